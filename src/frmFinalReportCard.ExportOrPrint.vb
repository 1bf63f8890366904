' Builds the final report card output for the options chosen on this form, and reports progress
' for it. ExportOrPrint first loads logo paths, address parameters and class teacher details. If
' validation passes, it saves the form values, refreshes the data path and loads the report data,
' plus the optional co-scholastic subjects, marks and tools. It then passes a mode to export,
' which either exports, prints or uploads. After an upload it removes the local working folders
' and reports the result from the shared uploadStatus flag, which uploaded() can also set.
' setProgressBar turns a running count into the bar value and percentage label.
Partial Public Class frmFinalReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Key passed to uploadtoeSSOnline to name the file action for this upload.
    ''' </summary>
    Private Const strFileActionKey As String = "RALLEREL_REPORT_CARDS"

    ''' <summary>
    ''' val picks the output mode: "E" exports, "U" and "eSSOnline" upload, and any other value
    ''' prints.
    ''' </summary>
    Private Sub ExportOrPrint(ByVal val As String)
        ' These three paths are built from gDataPath before it is reassigned further down, so they
        ' use its earlier value.
        CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\USALogo"
        signaturePath = gDataPath & "LOGOS\Signature"
        address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        address2 = getParams("USA_ADDRESS2", conReg, Nothing)
        address3 = getParams("USA_ADDRESS3", conReg, Nothing)
        address4 = getParams("USA_ADDRESS4", conReg, Nothing)
        ' Teacher details are loaded even when validation then fails.
        getClassTeacherDetails()
        ' When this is False nothing is saved, loaded or output, and no message is raised here.
        If isValidExport() Then
            saveFormValues()
            ' The refreshed path feeds the student register source built on the next line.
            gDataPath = getPath()
            dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=DB_PASSWORD].studentRegister"
            getData()
            ' Part 2 and Part 3 data load only with this box ticked, and the tools load only when
            ' both boxes are ticked.
            If chkShowCo_Scholastic_Subjects.Checked = True Then
                getPart2Subjects()
                getPart2TrialMarks()
                getPart3Subjects()
                getPart3TrialMarks()
                If chkShowTools.Checked = True Then
                    getPart2Tools()
                    getPart2ToolMarks()
                    getPart3Tools()
                    getPart3ToolMarks()
                End If
            End If

            ' Grade-only output needs a second flag, noDataGradeOnly, to be False as well as
            ' noData.
            If chkGradeOnly.Checked = True Then
                If noData = False Then
                    If noDataGradeOnly = False Then
                        If val = "E" Then
                            export(False, "E")
                        ElseIf val = "U" Then
                            ' This branch does not assign uploadStatus here, so the message below
                            ' reflects whatever last set it, such as uploaded().
                            export(False, "U")
                            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard") = True Then
                                System.IO.Directory.Delete("C:\LORRATRA\FinalReportCard", True)
                            End If
                            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard") = True Then
                                System.IO.Directory.Delete("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard", True)
                            End If
                            If uploadStatus > 0 Then
                                uMsgI("Final Report Card uploading completed")
                            Else
                                uMsgI("Final Report Card Upload Failed")
                            End If
                        ElseIf val = "eSSOnline" Then
                            ' Leftover upload files are removed before exporting, so the upload
                            ' carries only this run's output.
                            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\") = True Then
                                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                            End If
                            ' The grade-only branch also clears the Excel folder before exporting;
                            ' the branch without grade-only does not.
                            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard\Excel\") = True Then
                                FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\FinalReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                            End If
                            export(False, "eSSOnline")
                            If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard") = True Then
                                System.IO.Directory.Delete("C:\LORRATRA\FinalReportCard", True)
                            End If
                            ' The label is made visible here before its text changes; the branch
                            ' without grade-only only sets the text.
                            lblProgressPercentage.Visible = True
                            lblProgressPercentage.Text = "uploading started..."
                            blnSuccessUpload = uploadtoeSSOnline(strFileActionKey)
                            ' A False result sets uploadStatus to 0.
                            If blnSuccessUpload Then
                                uploadStatus = 1
                            Else
                                uploadStatus = 0
                            End If
                            If uploadStatus > 0 Then
                                lblProgressPercentage.Visible = True
                                lblStudCount.Visible = True
                                pgbTermRC.Visible = True
                                lblProgressPercentage.Text = "uploading completed"
                                ' Runs only after a successful upload, before the timer starts.
                                UpdateParams("z†‰‰|z‹")
                                startTimer()
                                uMsgI("Final Report Card uploading completed")
                                ' On success the Excel folder is cleared again; after a failure
                                ' its files are left in place.
                                If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard\Excel\") = True Then
                                    FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\FinalReportCard\Excel\", FileIO.DeleteDirectoryOption.DeleteAllContents)
                                End If
                            Else
                                lblProgressPercentage.Text = "uploading failed"
                                ' The server response captured by the upload is passed on so the
                                ' failure can be shown with it.
                                showFailedMessage(strOnlineResponse)

                            End If
                        Else
                            ' Any val other than "E", "U" or "eSSOnline" prints, because the first
                            ' argument is True.
                            export(True, "P")
                        End If
                    Else
                        ' Reached when noData is False but noDataGradeOnly is True.
                        uMsgE("Grade is not Generated during Termly Conversion." & vbCrLf & " Please do it again for all the Term.")
                        btnSelStudents.Focus()
                    End If
                Else
                    ' Reached when noData is True, so no grade-only check is made.
                    uMsgE("Termly Conversion not Done")
                    btnSelStudents.Focus()
                End If
            Else
                ' Without grade-only, only noData decides whether output runs.
                If noData = False Then
                    If val = "E" Then
                        export(False, "E")
                    ElseIf val = "U" Then
                        ' As in the grade-only branch, uploadStatus is read below without being
                        ' assigned here.
                        export(False, "U")
                        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard") = True Then
                            System.IO.Directory.Delete("C:\LORRATRA\FinalReportCard", True)
                        End If
                        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard") = True Then
                            System.IO.Directory.Delete("C:\LORRATRA\TOWEB\RALLEREL\uploadFinalReportCard", True)
                        End If
                        If uploadStatus > 0 Then
                            uMsgI("Final Report Card uploading completed")
                        Else
                            uMsgI("Final Report Card Upload Failed")
                        End If
                    ElseIf val = "eSSOnline" Then
                        ' This path has no trailing separator, unlike the grade-only branch, but
                        ' names the same folder.
                        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS") = True Then
                            FileIO.FileSystem.DeleteDirectory("C:\LORRATRA\TOWEB\ESSONLINE\UPLOADS\" & installationId & "\RALLEREL\REPORTCARDS", FileIO.DeleteDirectoryOption.DeleteAllContents)
                        End If
                        export(False, "eSSOnline")
                        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\FinalReportCard") = True Then
                            System.IO.Directory.Delete("C:\LORRATRA\FinalReportCard", True)
                        End If
                        lblProgressPercentage.Text = "uploading started..."
                        ' The same key is used as in the grade-only branch, so both kinds of
                        ' output share one file action.
                        blnSuccessUpload = uploadtoeSSOnline(strFileActionKey)
                        If blnSuccessUpload Then
                            uploadStatus = 1
                        Else
                            uploadStatus = 0
                        End If
                        If uploadStatus > 0 Then
                            lblProgressPercentage.Visible = True
                            lblStudCount.Visible = True
                            pgbTermRC.Visible = True
                            lblProgressPercentage.Text = "uploading completed"
                            UpdateParams("z†‰‰|z‹")
                            startTimer()
                            uMsgI("Final Report Card uploading completed")
                        Else
                            lblProgressPercentage.Text = "uploading failed"
                            showFailedMessage(strOnlineResponse)

                        End If
                    Else
                        ' Fallback print for any other val value.
                        export(True, "P")
                    End If
                Else
                    ' Same message as the grade-only case when noData is True.
                    uMsgE("Termly Conversion not Done")
                    btnSelStudents.Focus()
                End If
            End If



        End If
    End Sub

    ''' <summary>
    ''' Lets other code flag a successful upload; the "U" branches read this flag to choose their
    ''' message.
    ''' </summary>
    Public Sub uploaded()
        uploadStatus = 1
    End Sub

    ''' <summary>
    ''' Both arguments must be counts on the same scale; totCnt of zero makes the Decimal division
    ''' throw DivideByZeroException.
    ''' </summary>
    Private Sub setProgressBar(totCnt As Long, curTot As Decimal)
        Dim dblTemp As Decimal
        ' For example, curTot 3 of totCnt 8 gives 0.375 × 100 = 37.5 before rounding.
        dblTemp = (curTot / totCnt) * 100
        dblTemp = ourRound(dblTemp)
        ' The bar throws if Value falls outside its Minimum–Maximum range, so curTot above totCnt
        ' can fail on a 0–100 bar.
        pgbTermRC.Value = Convert.ToInt32(dblTemp)
        ' The label rounds the already-rounded value again, so it matches the bar's value.
        lblProgressPercentage.Text = ourRound(dblTemp) & "%"
    End Sub
End Class
