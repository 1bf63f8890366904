' Initialization runs initForm, which sets the title icon and refreshes the form, then calls
' getDtGraph.
Imports System.Math

Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    Private Sub init()
        initForm()
        getDtGraph()
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
        refreshForm()
    End Sub

End Class
