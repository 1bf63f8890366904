' Shows the tool report in rvToolRpt from frmToolRpt.dtView, which that form must fill before this
' one loads. When the table has rows, the school name and place are passed to ViewRpt as named
' values with the table. So are frmToolRpt's division, assessment, admission-number, mark/grade,
' percentage and maximum-grade-point settings. An empty table gives a message instead.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports System.Printing
Imports System.Drawing.Printing
Public Class rptToolMarkEntry

    Dim reportPath As String
    Public FrmName As String
    Private Sub view()

        Dim dt As New DataTable
        Dim rptType As New Hashtable
        dt = frmToolRpt.dtView

        If dt.Rows.Count > 0 Then
            rptType.Add("strSchool", gSchoolFirstName + " " + gSchoolSecondName)
            rptType.Add("strPlace", gSchoolPlace)
            rptType.Add("strDivision", frmToolRpt.StrDivision)
            rptType.Add("strTrail", frmToolRpt.StrTrail)
            rptType.Add("strAssessement", frmToolRpt.StrAssessement)
            rptType.Add("strAdmissionNo", frmToolRpt.StrAdmissionNo)
            rptType.Add("strMarkGrade", frmToolRpt.strMark)
            rptType.Add("strPercen", frmToolRpt.strPer)
            rptType.Add("strmxGrPoint", frmToolRpt.maxGradePoint)
            ViewRpt(rvToolRpt, dt, "dsToolRpt", "rdlcTool.rdlc", rptType)
        Else
            uMsgE("No Data for Specified Condition")
        End If

    End Sub

    Private Sub rptToolMarkEntry_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            showTitleIcon(Me)
            reportPath = Application.StartupPath + "\\" + "Rdlc" + "\\" + "\\" + "RALLEREL" + "\\"
            view()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try

    End Sub

End Class
