' Picks the graph's left position, width, height and placeholder height, plus a studPhotoColNo
' value, from the assessment count and the state of three option controls. One branch is chosen
' from assessmentCount, rdbBothActualAnConverted, chkShowOnlyGrade and chkGraph. That branch loads
' its four saved values through getFormSettings, using keys that end in its own case number. Any
' blank value then falls back to a fixed default. The results are left in the four graph text
' boxes and studPhotoColNo, so assessmentCount and the option controls must be set before this
' runs.
Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

#Region "Auto Generated Methods"
    ''' <summary>
    ''' The branches are tested top to bottom and the first match wins, so conditions that overlap
    ''' are settled by order. For example, a count of 3 with rdbBothActualAnConverted and chkGraph
    ''' checked and chkShowOnlyGrade clear fits case 2 before any later branch is tried. Every count
    ''' of zero or more reaches exactly one branch; a negative count matches only case 7, and then
    ''' only when all three checkboxes and the radio button are clear.
    ''' </summary>
    Private Sub getGraphSavedAndDefaultValues()
        ' Counts of 0 and 1 always take this layout, whatever the checkboxes say, because no
        ' option is tested here.
        If assessmentCount = 0 Or assessmentCount = 1 Then
            studPhotoColNo = 5
            ' Each branch reads keys with its own CASE suffix, so a value saved for one layout
            ' never feeds another. A blank or whitespace-only result counts as "not saved" and is
            ' replaced by the default below.
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE1", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE1", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE1", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE1", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                ' Assigning a numeric literal to Text converts it to a string, using the current
                ' culture's decimal separator.
                txtGraphLeft.Text = 0.45
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 17.6
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

            ' This check runs after the placeholder default is applied, so if both values are
            ' blank the height becomes the placeholder's 5. This branch alone ties height to the
            ' placeholder; the others use a fixed height default.
            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = txtGraphHeightPholder.Text
            End If

        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And chkGraph.Checked Then
            studPhotoColNo = 5
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE2", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE2", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE2", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE2", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.4
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.95
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount > 1 And assessmentCount < 5 And Not rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And chkGraph.Checked Then
            studPhotoColNo = 5
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE3", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE3", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE3", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE3", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.78
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount > 3 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked Then
            ' This is the only branch that sets 11, and it is a fixed value not read from saved
            ' settings.
            studPhotoColNo = 11
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE4", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE4", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE4", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE4", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 12.65
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 14.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 3.2
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount > 4 And Not rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked Then
            studPhotoColNo = 5
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE5", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE5", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE5", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE5", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 12.65
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 13.5
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 3.2
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If


        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked And chkGraph.Checked Then
            studPhotoColNo = 5
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE6", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE6", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE6", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE6", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.9
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4.5
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount <= 4 And Not chkGraph.Checked And Not chkShowOnlyGrade.Checked And Not rdbBothActualAnConverted.Checked Then
            studPhotoColNo = 15
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE7", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE7", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE7", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE7", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.9
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4.5
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And Not chkGraph.Checked Then
            studPhotoColNo = 15
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE8", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE8", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE8", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE8", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.9
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4.5
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If

        ElseIf assessmentCount > 1 And chkShowOnlyGrade.Checked And Not chkGraph.Checked Then
            studPhotoColNo = 12
            txtGraphLeft.Text = getFormSettings(Name, "GRAPH_LEFT_CASE9", conReg, Nothing)
            txtGraphHeight.Text = getFormSettings(Name, "GRAPH_HEIGHT_CASE9", conReg, Nothing)
            txtGraphWidth.Text = getFormSettings(Name, "GRAPH_WIDTH_CASE9", conReg, Nothing)
            txtGraphHeightPholder.Text = getFormSettings(Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE9", conReg, Nothing)

            If String.IsNullOrWhiteSpace(txtGraphLeft.Text) Then
                txtGraphLeft.Text = 8.9
            End If

            If String.IsNullOrWhiteSpace(txtGraphWidth.Text) Then
                txtGraphWidth.Text = 9.1
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeight.Text) Then
                txtGraphHeight.Text = 4.5
            End If

            If String.IsNullOrWhiteSpace(txtGraphHeightPholder.Text) Then
                txtGraphHeightPholder.Text = 5
            End If
        End If
    End Sub
#End Region

End Class
