' Drives the report card's export, upload and print runs and keeps the promotion settings and
' progress display in step with them. setPromotionSetting reads the selected course's promotion
' method and sets the promotion checkbox and radio buttons to match. ExportOrPrint loads logo
' paths, address lines and class teacher details, validates, saves the form values and loads the
' marks data. When noData is not set, it calls export in the mode chosen by its argument.
' setProgressBar turns a processed count into a percentage for the bar and its label.
Imports Microsoft.VisualBasic.FileIO

Partial Public Class frmCBSEExactReportCard
    Inherits System.Windows.Forms.Form

#Region "setPromotionSetting"
    ''' <summary>
    ''' Returns True whenever the course has a setting row, even if the value matches none of the
    ''' three methods; in that case the raw value stays in promotionMethod and the controls are left
    ''' as they were.
    ''' </summary>
    Private Function setPromotionSetting() As Boolean
        Dim dt As New DataTable
        dt = getDataTable("SELECT PromotionMethod FROM USACoursePromotionSetting WHERE CourseId=" & cboCourse.SelectedValue, conSchool, Nothing)
        If dt.Rows.Count > 0 Then
            ' promotionMethod first holds the stored number for comparison and is then overwritten
            ' with a text label.
            promotionMethod = dt.Rows(0)("PromotionMethod")

            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then                'Overall
                promotionMethod = "OverAll"
                Me.chkShowPromotionGrade.Checked = False
                Me.rbnOverall.Checked = True
                Me.rdbOverAllGrade.Checked = False
                Me.rdbPromotionGrade.Checked = False

            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then   'Internal+Terminal....
                promotionMethod = "Internal+Terminal"
                Me.chkShowPromotionGrade.Checked = True
                Me.rbnOverall.Checked = False
                Me.rdbOverAllGrade.Checked = True
                Me.rdbPromotionGrade.Checked = False

            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then   'Internal/Terminal....
                promotionMethod = "Internal/Terminal"
                Me.chkShowPromotionGrade.Checked = True
                Me.rbnOverall.Checked = False
                Me.rdbOverAllGrade.Checked = False
                Me.rdbPromotionGrade.Checked = True
            End If
            setPromotionSetting = True
        Else
            setPromotionSetting = False
        End If
        Return setPromotionSetting
    End Function

#End Region

    ''' <summary>
    ''' "E" exports and "U" exports and then deletes both working folders with all their contents;
    ''' any other value exports in print mode.
    ''' </summary>
    Private Sub ExportOrPrint(ByVal val As String)
        CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\USALogo"
        signaturePath = gDataPath & "LOGOS\Signature"


        address1 = getParams("USA_ADDRESS1", conReg, Nothing)
        address2 = getParams("USA_ADDRESS2", conReg, Nothing)
        address3 = getParams("USA_ADDRESS3", conReg, Nothing)
        address4 = getParams("USA_ADDRESS4", conReg, Nothing)

        getClassTeacherDetails()

        ' Validation runs after the addresses and teacher details are loaded, and a failed check
        ' exits before any form values are saved.
        If Not isValidExport() Then
            Exit Sub
        End If

        saveFormValues()
        ' The logo paths above were built from gDataPath before this refresh.
        gDataPath = getPath()
        dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=YOUR_DB_PASSWORD].studentRegister"

        getData()

        ' Tool lists and tool marks are loaded only when co-scholastic subjects are also shown.
        If chkShowCo_Scholastic_Subjects.Checked Then
            getPart2Subjects()
            getPart2TrialMarks()
            getPart3Subjects()
            getPart3TrialMarks()

            If chkShowTools.Checked Then
                getPart2Tools()
                getPart2ToolMarks()
                getPart3Tools()
                getPart3ToolMarks()
            End If

        End If

        If Not noData Then
            If val = "E" Then
                export(False, "E")
            ElseIf val = "U" Then
                export(False, "U")
                If FileIO.FileSystem.DirectoryExists("C:\SCPRN\FinalReportCard") Then
                    FileIO.FileSystem.DeleteDirectory("C:\SCPRN\FinalReportCard", DeleteDirectoryOption.DeleteAllContents)
                End If
                If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard") Then
                    FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadFinalReportCard", DeleteDirectoryOption.DeleteAllContents)
                End If
                uMsgI("Final Report Card uploading completed")
            Else
                export(True, "P")
            End If
        Else
            uMsgE("Mark Entry not generated")
            Me.btnSelStudents.Focus()
        End If

    End Sub

    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Decimal)
        Dim currentPer As Decimal
        ' For example, totCnt 40 and curTot 10 give 25, so the bar shows 25 and the label "25%". A
        ' zero totCnt makes this Decimal division throw.
        currentPer = (curTot / totCnt) * 100
        currentPer = ourRound(currentPer)
        Me.pgbTermRC.Value = Convert.ToInt32(currentPer)
        Me.lblProgressPercentage.Text = ourRound(currentPer) & "%"
    End Sub

End Class
