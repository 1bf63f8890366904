' Deletes one student's mark-detail rows for a course-subject trial, and sets up the criteria
' workbook path. Both delete routines look up the trial-detail id from courseSubjectTrialId and
' admnno. They store it in the shared field trialEntrysDetId and run every query on conSchool
' inside the caller's transaction, so the caller decides whether to commit or roll back.
' deleteTool removes the tool rows and the trial-detail row, while deleteTempTool removes only the
' listed tool rows. getCriteriaFile builds the workbook path and, unless offline import is
' checked, clears any old copy before calling toWeb.
Imports System.IO
Imports System.Data.OleDb
Imports System.Drawing.Printing
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    Private Sub deleteTool(tranObj As OleDbTransaction)
        Dim str As String

        str = "Select USATrialMarkEntryDet.TrialEntryDetId" _
            & " From USATrialMarkEntry" _
            & " INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
            & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
        dt = getDataTable(str, conSchool, tranObj)
        ' If the student has no detail row for this trial, nothing is deleted; if there are
        ' several, only the first row's id is used.
        If dt.Rows.Count > 0 Then
            trialEntrysDetId = CInt(dt.Rows(0).Item(0))

            str = "SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & trialEntrysDetId & "))"
            dt = getDataTable(str, conSchool, tranObj)

            If dt.Rows.Count > 0 Then
                ' The child tool rows are deleted before their parent trial-detail row below.
                Call deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & trialEntrysDetId, conSchool, tranObj)
            End If

            Call deleteRecords("USATrialMarkEntryDet", "TrialEntryDetId=" & trialEntrysDetId, conSchool, tranObj)
        End If
    End Sub

    ''' <summary>
    ''' TempCouSubTrTool is pasted directly into an IN list, so it must already be a comma-separated
    ''' list of tool ids, such as "4,7,9".
    ''' </summary>
    Private Sub deleteTempTool(tranObj As OleDbTransaction, TempCouSubTrTool As String)
        Dim str As String

        str = "Select USATrialMarkEntryDet.TrialEntryDetId" _
            & " From USATrialMarkEntry" _
            & " INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " _
            & " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & admnno & " )) "
        dt = getDataTable(str, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            trialEntrysDetId = CInt(dt.Rows(0).Item(0))

            str = "SELECT USAToolMarkEntryDet.ToolEntryDetId
                    From USAToolMarkEntryDet
                    Where (((USAToolMarkEntryDet.TrialEntryDetId) = " & trialEntrysDetId & ") And USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & "))"
            dt = getDataTable(str, conSchool, tranObj)

            ' Unlike deleteTool, this leaves the USATrialMarkEntryDet row in place and removes
            ' only the chosen tools' rows.
            If dt.Rows.Count > 0 Then
                Call deleteRecords("USAToolMarkEntryDet", "TrialEntryDetId=" & trialEntrysDetId & "And USAToolMarkEntryDet.CourseSubjectTrialToolId IN(" & TempCouSubTrTool & ")", conSchool, tranObj)
            End If
        End If
    End Sub

    Private Sub getCriteriaFile()
        ' Each folder level is created in turn from the root down, and a folder that already
        ' exists is left as it is.
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN") = False Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN")
        End If
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB") = False Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB")
        End If
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL") = False Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL")
        End If
        If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\markImport") = False Then
            FileIO.FileSystem.CreateDirectory("C:\SCPRN\TOWEB\RALLEREL\markImport")
        End If

        ' "&" and "/" are replaced because the names go into a file name and a query string; for
        ' example, "Maths & Stats" becomes "Maths And Stats".
        subName = subName.Replace("&", "And")
        subName = subName.Replace("/", "-")

        ' optsubname is cleaned only when it is set, and it is used only when optSubId is
        ' positive.
        If optsubname <> Nothing Then
            optsubname = optsubname.Replace("&", "And")
            optsubname = optsubname.Replace("/", "-")
        End If

        assessmentName = assessmentName.Replace("&", "And")
        assessmentName = assessmentName.Replace("/", "-")

        ' A positive optSubId selects the optional subject name; otherwise subName is used, giving
        ' division_subject_term_assessment_Criteria.xlsx.
        If optSubId > 0 Then
            markImportExcelDir = "C:\SCPRN\TOWEB\RALLEREL\markImport\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Criteria.xlsx"
            ' With offline import checked, only markImportExcelDir is set, and any existing file
            ' at that path is kept.
            If Me.chkOfflineImport.Checked = False Then
                ' Dir returns an empty string when the file is absent, so Kill runs only on an
                ' existing copy, before toWeb is called with the same file name.
                If Dir(markImportExcelDir) <> "" Then
                    Kill(markImportExcelDir)
                End If
                toWeb("Mark Entry Import", "&EntryType=3&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Criteria.xlsx&rand=55", "")
            End If
        Else
            markImportExcelDir = "C:\SCPRN\TOWEB\RALLEREL\markImport\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Criteria.xlsx"
            If Me.chkOfflineImport.Checked = False Then
                If Dir(markImportExcelDir) <> "" Then
                    Kill(markImportExcelDir)
                End If
                toWeb("Mark Entry Import", "&EntryType=3&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Criteria.xlsx&rand=55", "")
            End If
        End If

    End Sub
End Class
