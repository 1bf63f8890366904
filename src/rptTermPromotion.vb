' Shows one of two reports in rvTermPromotion, chosen at load by FrmName: a promotion-based term
' report fed from frmTermPromotionRpt, or a tabulation or rank report fed from
' frmGeneralTabulationRpt. Each path takes the table that the source form has already built and
' shows a message if it has no rows. Otherwise it collects header values into a Hashtable and
' passes them to ViewRpt with the table, a dataset name and an .rdlc file name. FrmName must be
' set before the form is shown, because Load reads it only once.
Imports Microsoft.Reporting.WinForms
Imports System.Data.OleDb
Imports System.Printing
Imports System.Drawing.Printing

Public Class rptTermPromotion

    ''' <summary>
    ''' Set by the caller. Load compares it with exactly "frmTermPromotionRpt" or
    ''' "frmGeneralTabulationRpt", and any other value leaves the title unchanged and loads no
    ''' report.
    ''' </summary>
    Public FrmName As String

    Private Sub viewTermPromotionBased()
        Dim dt As New DataTable
        Dim rptType As New Hashtable
        Dim rptName As String

        ' A StrCheck of "Yes" selects the consolidated title, and any other value, including an
        ' empty one, gives the plain title.
        If frmTermPromotionRpt.StrCheck = "Yes" Then
            rptName = "Consolidated Term Report - Promotion Based"
        Else
            rptName = "Term Report - Promotion Based"
        End If

        dt = frmTermPromotionRpt.dtRpt
        ' If dtRpt was never filled and is Nothing, reading Rows throws, and the Try in the Load
        ' handler passes the message to errorTrap.
        If dt.Rows.Count > 0 Then
            rptType.Add("StrCourse", frmTermPromotionRpt.StrCourse)
            rptType.Add("StrDivision", frmTermPromotionRpt.StrDivision)
            rptType.Add("StrTerm", frmTermPromotionRpt.StrTerm)
            rptType.Add("StrSubject", frmTermPromotionRpt.StrSubject)
            rptType.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            rptType.Add("StrPlace", gSchoolPlace)
            rptType.Add("StrRptName", rptName)
            rptType.Add("Grade", frmTermPromotionRpt.StrGrade)
            rptType.Add("IntAdmissionNo", frmTermPromotionRpt.ChkAdmissionNo)
            rptType.Add("IntTotMaxMark", frmTermPromotionRpt.Tot_MaxMark)
            rptType.Add("StrCheck", frmTermPromotionRpt.StrCheck)
            ViewRpt(rvTermPromotion, dt, "dsTermPromotion", "rdlcTermPromotion.rdlc", rptType)
        Else
            uMsgE("No Data for Specified Condition")
        End If

    End Sub

    Private Sub viewGeneralTabulation()
        Dim dt As New DataTable
        Dim rptType As New Hashtable
        Dim rptName As String = "Tabulation Analysis"

        dt = frmGeneralTabulationRpt.dtRpt
        If dt.Rows.Count > 0 Then
            rptType.Add("Str1", frmGeneralTabulationRpt.Str1)
            rptType.Add("Str2", frmGeneralTabulationRpt.Str2)
            rptType.Add("Str3", frmGeneralTabulationRpt.Str3)
            rptType.Add("Str4", frmGeneralTabulationRpt.Str4)
            rptType.Add("Str5", frmGeneralTabulationRpt.Str5)
            rptType.Add("Str6", frmGeneralTabulationRpt.Str6)
            rptType.Add("Str7", frmGeneralTabulationRpt.Str7)
            rptType.Add("Str8", frmGeneralTabulationRpt.Str8)
            rptType.Add("Str9", frmGeneralTabulationRpt.Str9)
            rptType.Add("StrPromotion", frmGeneralTabulationRpt.StrPromotion)
            rptType.Add("StrSchool", gSchoolFirstName + " " + gSchoolSecondName)
            rptType.Add("StrPlace", gSchoolPlace)

            ' An IntStudentwise of 1 gives a rank-list title, and any other value gives a
            ' tabulation title. A non-empty StrShow is added in brackets, so StrShow "Top 10"
            ' gives "Student Rank List (Top 10)".
            If frmGeneralTabulationRpt.IntStudentwise = 1 Then
                If frmGeneralTabulationRpt.StrShow <> "" Then
                    rptName = "Student Rank List (" + frmGeneralTabulationRpt.StrShow + ")"
                Else
                    rptName = "Student Rank List"
                End If
            Else
                If frmGeneralTabulationRpt.StrShow <> "" Then
                    rptName = "Tabulation Analysis (" + frmGeneralTabulationRpt.StrShow + ")"
                Else
                    rptName = "Tabulation Analysis"
                End If

            End If

            ' Hashtable.Add throws on a repeated key, so a new entry needs a key that has not been
            ' used above.
            rptType.Add("StrRptName", rptName)
            rptType.Add("IntStudentwise", frmGeneralTabulationRpt.IntStudentwise)
            rptType.Add("IntSubjectwise", frmGeneralTabulationRpt.IntSubjectwise)
            rptType.Add("IntCou_or_Div_wise", frmGeneralTabulationRpt.IntCou_or_Div_wise)
            ViewRpt(rvTermPromotion, dt, "dsGeneralTabulationRpt", "rdlcGeneralTabulation.rdlc", rptType)
        Else
            uMsgE("No Data for Specified Condition")
        End If

    End Sub

    Private Sub rptTermPromotion_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            showTitleIcon(Me)
            If (FrmName = "frmTermPromotionRpt") Then
                Me.Text = "Term Report - Promotion Based"
                viewTermPromotionBased()
            ElseIf (FrmName = "frmGeneralTabulationRpt") Then
                Me.Text = "Tabulation Analysis"
                viewGeneralTabulation()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
