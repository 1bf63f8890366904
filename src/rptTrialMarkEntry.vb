' Fills rvTrialMarkEntry with one of two local reports, chosen by FrmName. The co-scholastic
' assessment report is fed from frmco_scholasticAssessmentRpt, and for any other FrmName the
' assessment mark entry report is fed from frmTrialMarkEntryRpt. Load sets the window title and
' reportPath, then calls view. View clears the viewer, binds the source form's table as the only
' data source, sets the rdlc path, and pushes every header value as a ReportParameter before
' refreshing. The source form's fields must be filled before this form loads, and reportPath must
' be set before view runs because the rdlc path is built from it.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports System.Printing
Imports System.Drawing.Printing
Public Class rptTrialMarkEntry
    Dim reportPath As String
    Dim strFeeColl As String = "NO"
    Public FrmName As String
    Public TotalMark As String = ""
    Public StrViewTrial As String = ""
    Private Sub view()
        ' Clearing first drops any report already rendered in the viewer before the new definition
        ' and data are loaded.
        rvTrialMarkEntry.Clear()

        Dim ds As New ReportDataSource
        Dim da As New OleDb.OleDbDataAdapter
        Dim cmd As New OleDb.OleDbCommand
        Dim dsReferences As New DataSet
        Dim hides As String = ""
        Dim rptName As String = ""

        ' Only the exact text "CoScholasticAsesmntRpt" takes the co-scholastic branch, and every
        ' other value, including an unset FrmName, falls to the mark entry report.
        If FrmName = "CoScholasticAsesmntRpt" Then
            hides = "YES"
            rptName = "Co-Scholastic Assessment Mark Entry Report"
            ds.Name = "dsCoscholasticEntry"
            ds.Value = frmco_scholasticAssessmentRpt.dt
            ' The sources are cleared before adding so that exactly one source named
            ' dsCoscholasticEntry is bound. That name has to match the dataset name inside the
            ' rdlc file.
            rvTrialMarkEntry.LocalReport.DataSources.Clear()
            rvTrialMarkEntry.LocalReport.ReportPath = reportPath + "rdlcCoscholasticMarkEntry.rdlc"
            rvTrialMarkEntry.LocalReport.DataSources.Add(ds)

            ' The term and division captions carry the assessment and part inline. For example,
            ' StrTerm "Term 1" and StrTrail "FA1" give "Term 1     Assessment : FA1".
            Dim strTerm As String = frmco_scholasticAssessmentRpt.StrTerm + "     " + "Assessment : " + frmco_scholasticAssessmentRpt.StrTrail
            Dim Divisions As String = frmco_scholasticAssessmentRpt.StrDivision + "          " + "Part : " + frmco_scholasticAssessmentRpt.StrPart
            Dim paramDivisions As New ReportParameter("strDivision", Divisions)
            Dim paramCourse As New ReportParameter("strrCourse", frmco_scholasticAssessmentRpt.StrCourse)
            Dim paramAsessement As New ReportParameter("strAssessement", frmco_scholasticAssessmentRpt.StrAssessement)
            Dim paramPart As New ReportParameter("strPart", frmco_scholasticAssessmentRpt.StrPart)
            Dim paramSubject As New ReportParameter("strSubject", frmco_scholasticAssessmentRpt.StrSubject)
            Dim paramTerm As New ReportParameter("strTerm", strTerm)
            Dim paramTrail As New ReportParameter("strTrail", frmco_scholasticAssessmentRpt.StrTrail)
            Dim paramAdmissnNo As New ReportParameter("strAdmissionNo", frmco_scholasticAssessmentRpt.StrAdmissionNo)
            Dim paramGrade As New ReportParameter("strGrade", frmco_scholasticAssessmentRpt.StrGrade)
            Dim paramSchool As New ReportParameter("strSchool", gSchoolFirstName + " " + gSchoolSecondName)
            Dim paramPlace As New ReportParameter("strPlace", gSchoolPlace)
            Dim paramHidePer As New ReportParameter("strHidePer", hides)
            Dim paramRptName As New ReportParameter("strRptName", rptName)
            Dim factor As New PageSettings
            factor.Margins = New Printing.Margins(0, 0, 0, 0)
            Dim paperSize As New PaperSize

            rvTrialMarkEntry.LocalReport.DisplayName = "rdlcCo-Scholastic AssessmentReport"
            ' All parameters are set in one call after ReportPath is assigned, so their names are
            ' matched against that report's definition.
            rvTrialMarkEntry.LocalReport.SetParameters(New ReportParameter() {paramDivisions, paramCourse, paramAsessement, paramPart, paramSubject, paramTerm, paramTrail, paramAdmissnNo, paramGrade, paramSchool, paramPlace, paramRptName, paramHidePer})
            rvTrialMarkEntry.RefreshReport()
        Else
            hides = "No"
            rptName = "Assessment Mark Entry Report"
            ds.Name = "dsTrialmarkEntry"
            ds.Value = frmTrialMarkEntryRpt.dt

            Dim dtReport As New DataTable
            Dim hideTotal As Boolean = False
            Dim maxMark1 As String = frmTrialMarkEntryRpt.maxMark

            ' When ConvertToWeight is 1, the code counts distinct Weightage values, and otherwise
            ' distinct MaxMark values. ToTable(True, ...) keeps null as a distinct row, so the
            ' filter removes it before counting. Exactly one remaining value sets hideTotal to
            ' True, while two or more values, or none, leave it False. For example, MaxMark 50 on
            ' every row leaves one row and hides the total, while 50 and 25 show it.
            If frmTrialMarkEntryRpt.ConvertToWeight = 1 Then
                dtReport = frmTrialMarkEntryRpt.dt.DefaultView.ToTable(True, "Weightage")
                Dim dvr As DataView
                dvr = dtReport.DefaultView
                dvr.RowFilter = "Weightage IS NOT NULL"
                dtReport = dvr.ToTable
                If dtReport.Rows.Count > 0 Then
                    If dtReport.Rows.Count > 1 Then
                        hideTotal = False
                    Else
                        hideTotal = True
                    End If
                End If
            Else
                dtReport = frmTrialMarkEntryRpt.dt.DefaultView.ToTable(True, "MaxMark")
                Dim dvr As DataView
                dvr = dtReport.DefaultView
                dvr.RowFilter = "MaxMark IS NOT NULL"
                dtReport = dvr.ToTable
                If dtReport.Rows.Count > 0 Then
                    If dtReport.Rows.Count > 1 Then
                        hideTotal = False
                    Else
                        hideTotal = True
                    End If
                End If
            End If

            rvTrialMarkEntry.LocalReport.DataSources.Clear()
            rvTrialMarkEntry.LocalReport.ReportPath = reportPath + "rdlcTrialMarkEntry.rdlc"
            rvTrialMarkEntry.LocalReport.DataSources.Add(ds)

            Dim Term As String
            ' The assessment suffix is added only when a specific assessment is chosen, and
            ' "(Custom...)" or "All" leave just the term plus two spaces. For example, "Term 1"
            ' and "FA1" give "Term 1        Assessment :    FA1".
            If frmTrialMarkEntryRpt.StrTrail <> "(Custom...)" And frmTrialMarkEntryRpt.StrTrail <> "All" Then
                Term = frmTrialMarkEntryRpt.StrTerm + "        " + "Assessment :    " + frmTrialMarkEntryRpt.StrTrail
            Else
                Term = frmTrialMarkEntryRpt.StrTerm + "  "
            End If

            Dim Divisions As String = frmTrialMarkEntryRpt.StrDivision + "          " + "Part : " + frmTrialMarkEntryRpt.StrPart
            Dim paramDivisions As New ReportParameter("strDivision", Divisions)
            Dim paramCourse As New ReportParameter("strrCourse", frmTrialMarkEntryRpt.StrCourse)

            Dim StrAssessement As String
            ' The placeholder choices "(Custom...)" and "All" become an empty assessment caption.
            If frmTrialMarkEntryRpt.StrAssessement <> "(Custom...)" And frmTrialMarkEntryRpt.StrAssessement <> "All" Then
                StrAssessement = frmTrialMarkEntryRpt.StrAssessement
            Else
                StrAssessement = ""
            End If

            Dim paramAsessement As New ReportParameter("strAssessement", StrAssessement)
            Dim paramPart As New ReportParameter("strPart", frmTrialMarkEntryRpt.StrPart)
            Dim paramSubject As New ReportParameter("strSubject", frmTrialMarkEntryRpt.StrSubject)
            Dim paramTerm As New ReportParameter("strTerm", Term)
            Dim StrTrail As String
            ' Unlike the term caption, "All" passes through here as the trail text, and only
            ' "(Custom...)" is replaced, by a single space.
            If frmTrialMarkEntryRpt.StrTrail <> "(Custom...)" Then
                StrTrail = frmTrialMarkEntryRpt.StrTrail
            Else
                StrTrail = " "
            End If
            Dim paramTrail As New ReportParameter("strTrail", StrTrail)
            Dim paramAdmissnNo As New ReportParameter("strAdmissionNo", frmTrialMarkEntryRpt.StrAdmissionNo)
            Dim paramGrade As New ReportParameter("strGrade", frmTrialMarkEntryRpt.StrGrade)

            Dim paramMarkOnly As New ReportParameter("strMarkOnly", frmTrialMarkEntryRpt.StrMarkOnly)
            Dim paramTotalGrade As New ReportParameter("strTotalGrade", frmTrialMarkEntryRpt.StrTotalGrade)
            Dim paramSchool As New ReportParameter("strSchool", gSchoolFirstName + " " + gSchoolSecondName)
            Dim paramPlace As New ReportParameter("strPlace", gSchoolPlace)
            Dim paramHidePer As New ReportParameter("strHidePer", hides)
            Dim paramRptName As New ReportParameter("strRptName", rptName)
            Dim paramMaxMark As New ReportParameter("strMaxMark", CStr(frmTrialMarkEntryRpt.maxMark))
            Dim paramParam As New ReportParameter("strParamMark", CStr(frmTrialMarkEntryRpt.strParamMark))
            Dim paramConvertToVisible As New ReportParameter("strConvertToVisible", frmTrialMarkEntryRpt.ConvertToVisible)
            Dim paramTotalMark As New ReportParameter("strTotalMark", TotalMark)
            Dim paramPromotion As New ReportParameter("StrPromotion", frmTrialMarkEntryRpt.StrPromotion)
            Dim paramTotalShown As New ReportParameter("StrTotalShown", frmTrialMarkEntryRpt.StrTotalShown)
            ' CStr of a Boolean gives "True" or "False", and that string is what the report
            ' receives as strHideTotal.
            Dim paramHideTotal As New ReportParameter("strHideTotal", CStr(hideTotal))

            Dim factor As New PageSettings
            factor.Margins = New Printing.Margins(0, 0, 0, 0)
            Dim paperSize As New PaperSize
            rvTrialMarkEntry.LocalReport.DisplayName = "rdlcAssessment"
            rvTrialMarkEntry.LocalReport.SetParameters(New ReportParameter() {paramDivisions, paramCourse, paramAsessement, paramPart, paramSubject, paramTerm, paramTrail, paramAdmissnNo, paramGrade, paramMarkOnly, paramTotalGrade, paramSchool, paramPlace, paramRptName, paramHidePer, paramHideTotal, paramConvertToVisible, paramMaxMark, paramParam, paramPromotion, paramTotalShown})
            rvTrialMarkEntry.RefreshReport()
        End If
    End Sub

    Private Sub frmCollectionPreview_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            If (FrmName = "CoScholasticAsesmntRpt") Then
                Me.Text = "Co-Scholastic Assessment Mark Entry Report"
            Else
                Me.Text = "Assessment Mark Entry Report"
            End If
            showTitleIcon(Me)
            showTitleIcon(Me)
            ' The path is built from the application's startup folder, and view appends the rdlc
            ' file name to it directly, so the trailing separator is needed.
            reportPath = Application.StartupPath + "\\" + "Rdlc" + "\\" + "\\" + "RALLEREL" + "\\"
            view()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

End Class
