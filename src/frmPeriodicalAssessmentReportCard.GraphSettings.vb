' Saves the graph's left, height and width text box values under setting keys chosen by the
' current report options, so each display combination keeps its own graph layout. Every value goes
' to SaveFormSettings with the form's name and conReg.
Partial Public Class frmPeriodicalAssessmentReportCard
    Inherits System.Windows.Forms.Form

    Private Sub saveGraphSavedAndDefaultValues()
        ' The four branches cover every combination of the two checkboxes, so exactly one case
        ' suffix from 1 to 4 is always used.
        If chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = False Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE1", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE1", txtGraphHeight.Text, conReg, Nothing)
            ' Width gets an A or B key while left and height stay shared. For example, separate
            ' pass checked with rdbPtOrNbOrSe unselected saves GRAPH_WIDTH_CASE1B.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE1A", txtGraphWidth.Text, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE1B", txtGraphWidth.Text, conReg, Nothing)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = False Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE2", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE2", txtGraphHeight.Text, conReg, Nothing)
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Then
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE2A", txtGraphWidth.Text, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE2B", txtGraphWidth.Text, conReg, Nothing)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = False And chkShowOnlyGrade.Checked = True Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE3", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE3", txtGraphHeight.Text, conReg, Nothing)
            ' Unlike cases 1 and 2, selecting rdbPtAndNbAndSe also chooses the A width key here.
            If chkSeperatePass.Checked = False Or rdbPtOrNbOrSe.Checked = True Or rdbPtAndNbAndSe.Checked = True Then
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE3A", txtGraphWidth.Text, conReg, Nothing)
            Else
                SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE3B", txtGraphWidth.Text, conReg, Nothing)
            End If
        ElseIf chkShowCo_Scholastic_Subjects.Checked = True And chkShowOnlyGrade.Checked = True Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE4", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE4", txtGraphHeight.Text, conReg, Nothing)
            ' Case 4 uses one width key whatever the separate pass and radio states are.
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE4", txtGraphWidth.Text, conReg, Nothing)
        End If
    End Sub
End Class
