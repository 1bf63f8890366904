' Chooses where the student photo sits on the trial report card, and which column it belongs to,
' from the number of assessments shown and the display options. The single method picks one of
' nine layout cases from assessmentCount, rdbBothActualAnConverted, chkShowOnlyGrade and chkGraph.
' For that case it sets studPhotoColNo and loads the saved top, left, height and width through
' getFormSettings into the four photo text boxes. Any setting that comes back blank gets a fixed
' default for the case, and a final check can still change studPhotoColNo for larger assessment
' counts. The results stay in form state only: the four text boxes and studPhotoColNo.
Imports Microsoft.Reporting.WinForms
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Model
Imports Amazon.S3.Util
Imports ESSOnline.CryptorEngine

Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The ElseIf chain is tested top to bottom and only the first matching branch runs, so
    ''' reordering branches changes which layout is used. If no branch matches, the text boxes and
    ''' studPhotoColNo keep whatever they held before the call. Each branch reads keys ending in its
    ''' own case number, so every case keeps its own saved geometry.
    ''' </summary>
    Private Sub getStudentPhotoSavedAndDefaultValues()
        ' Case 1 looks only at the count, so with zero or one assessment the checkbox and radio
        ' options have no effect. Its defaults are left 1 and height 3.5, the only case with a
        ' taller default photo.
        If (assessmentCount = 0 Or assessmentCount = 1) Then
            studPhotoColNo = 5
            ' Each read overwrites the text box even when the stored setting is empty, so any
            ' earlier value is replaced by this case's default rather than kept.
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE1", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE1", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE1", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE1", conReg, Nothing)
            ' The blank checks run after all four reads, so a setting holding only spaces is
            ' treated like a missing one. The defaults are numbers assigned to Text and converted
            ' to strings implicitly, so 3.5 and 2.5 use the current culture's decimal separator.
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 1
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3.5
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And chkGraph.Checked) Then
            ' Case 2 covers two or three assessments with both actual and converted marks, not
            ' grade-only, and with the graph. Its default left offset is 2 instead of case 1's 1.
            studPhotoColNo = 5
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE2", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE2", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE2", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE2", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 1 And assessmentCount < 5 And Not rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And chkGraph.Checked) Then
            ' Case 3 differs from case 2 by having the radio option off, and it also admits a
            ' count of 4. Its defaults match case 2 but are saved under separate keys.
            studPhotoColNo = 5
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE3", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE3", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE3", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE3", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 3 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked) Then
            ' Case 4 ignores chkGraph. With more than three assessments, both marks shown and
            ' grade-only off, the photo uses column 11 and a default left of 8 whether or not the
            ' graph is on. A count of 4 under those options lands here rather than in case 2 or 8,
            ' which both stop below 4.
            studPhotoColNo = 11
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE4", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE4", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE4", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE4", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 8
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 4 And Not rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked) Then
            ' Case 5 sets column 5, but the check after the chain replaces it with 11 for counts
            ' of 5 or more under the same options. For example, a count of 5 with both options off
            ' ends with studPhotoColNo = 11 and case 5's position values.
            studPhotoColNo = 5
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE5", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE5", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE5", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE5", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 8
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 1 And chkShowOnlyGrade.Checked And chkGraph.Checked) Then

            ' Case 6 ignores rdbBothActualAnConverted, so any grade-only report with the graph and
            ' more than one assessment uses it. Its default left is 2.5.
            studPhotoColNo = 5
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE6", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE6", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE6", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE6", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 2.5
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount <= 4 And Not chkGraph.Checked And Not chkShowOnlyGrade.Checked And Not rdbBothActualAnConverted.Checked) Then
            ' Case 7 covers up to four assessments with the graph, grade-only and both-marks
            ' options all off, placing the photo in column 15 with default left 14. Counts above 4
            ' with those options off were already taken by case 5.
            studPhotoColNo = 15
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE7", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE7", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE7", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE7", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 14
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If

        ElseIf (assessmentCount > 1 And assessmentCount < 4 And rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked And Not chkGraph.Checked) Then
            ' Case 8 is case 2 without the graph, so the photo moves to column 15 with default
            ' left 14 instead of column 5 with left 2.
            studPhotoColNo = 15
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE8", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE8", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE8", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE8", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 14
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        ElseIf (assessmentCount > 1 And chkShowOnlyGrade.Checked And Not chkGraph.Checked) Then
            ' Case 9 is grade-only without the graph for more than one assessment, again
            ' regardless of the radio option. It uses column 12 with default left 14.
            studPhotoColNo = 12
            txtPhotoTop.Text = getFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE9", conReg, Nothing)
            txtPhotoLeft.Text = getFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE9", conReg, Nothing)
            txtPhotoHeight.Text = getFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE9", conReg, Nothing)
            txtPhotoWidth.Text = getFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE9", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) Then
                txtPhotoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtPhotoLeft.Text) Then
                txtPhotoLeft.Text = 14
            End If
            If String.IsNullOrWhiteSpace(txtPhotoHeight.Text) Then
                txtPhotoHeight.Text = 3
            End If
            If String.IsNullOrWhiteSpace(txtPhotoWidth.Text) Then
                txtPhotoWidth.Text = 2.5
            End If
        End If

        ' This check runs after whichever branch was taken and changes only the column, not the
        ' four position values. With assessmentCount at 5 or more and both options off, the chain
        ' has already chosen case 5, so the net effect is column 11 for that case. Every other
        ' branch needs one of these options on or a count below 5.
        If assessmentCount >= 5 And Not rdbBothActualAnConverted.Checked And Not chkShowOnlyGrade.Checked Then
            studPhotoColNo = 11
        End If


    End Sub

End Class
