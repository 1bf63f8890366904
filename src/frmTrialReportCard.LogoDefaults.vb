Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the logo placement for the current layout from the saved form settings. The same nine
    ''' conditions appear in the same order in both save routines, so a CASEn key suffix names the
    ''' same layout in all three. Changing one condition means changing it in all three places. For
    ''' any count of zero or more some branch always matches. A negative count with the chart shown
    ''' matches none, and the boxes then keep their previous text.
    ''' </summary>
    Private Sub getSchoolLogoSavedAndDefaultValues()
        ' Counts of 0 and 1 always use case 1, whatever the check boxes and the radio button say.
        If (assessmentCount = 0) Or (assessmentCount = 1) Then
            ' The four reads run before any blank check, so each box is overwritten with whatever
            ' getFormSettings returns for its CASE1 key, even if the box already held text. The
            ' blank tests below see that returned text, not the earlier contents of the box.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE1", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE1", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE1", conReg, Nothing)
            ' Each read writes only its own box and none reads another, so the order of these four
            ' reads does not change the result.
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE1", conReg, Nothing)
            ' Defaults apply only when the saved text is blank or whitespace. A saved "0" or any
            ' other saved value is kept as it is.
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                ' The Integer 0 is converted to the text "0" when it is assigned to Text, so the
                ' box ends up holding text just as a saved value would.
                txtLogoTop.Text = 0
            End If
            ' Each blank check reads and writes only its own box. Top, left and width can be
            ' checked in any order, while height depends only on txtLogoPlaceHolder.
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                ' Left defaults to 2 and top to 0 in all nine branches. Only the width literal
                ' differs from one layout to the next.
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                ' The default height is copied from txtLogoPlaceHolder, so that box must already
                ' hold a value. If it is blank, the height stays blank.
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            ' The width default is 15.7 here, 15.9 in case 2, 24.3 and 23.7 in the high-count
            ' cases 4 and 5, and 15.4 in cases 3, 6, 7, 8 and 9.
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                ' A Double assigned to Text is converted with the current culture, so this default
                ' reads "15,7" where the comma is the decimal separator. The same holds for every
                ' width default below.
                txtLogoWidth.Text = 15.7
            End If
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And rdbBothActualAnConverted.Checked = True And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            ' Trace: a count of 3 with the radio button set, grade-only clear and the chart shown
            ' fails the first test, because 3 is neither 0 nor 1, and matches this one. That reads
            ' the CASE2 keys and gives 15.9 for a blank width. With a count of 4 and the same
            ' options, the "< 4" bound fails here and case 4 takes the layout instead.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE2", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE2", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE2", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE2", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                ' From here on, the top, left and height defaults match case 1's exactly. A change
                ' to any of those shared defaults has to be repeated in all nine branches, or one
                ' layout will behave differently.
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                ' No other branch uses 15.9, so this default belongs to case 2 alone.
                txtLogoWidth.Text = 15.9
            End If
        ElseIf (assessmentCount > 1) And (assessmentCount < 5) And rdbBothActualAnConverted.Checked = False And chkShowOnlyGrade.Checked = False And chkGraph.Checked = True Then
            ' With the radio button clear, the upper bound is 5 instead of 4, so a count of 4
            ' still counts as a low-count layout. Trace: a count of 4 with the radio clear,
            ' grade-only clear and the chart shown fails case 2 on the radio test and matches
            ' here, so the CASE3 keys are read.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE3", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE3", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE3", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE3", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 15.4
            End If
        ElseIf (assessmentCount > 3) And (rdbBothActualAnConverted.Checked = True) And (chkShowOnlyGrade.Checked = False) Then
            ' Case 4 does not test chkGraph, so every count above 3 with the radio set and
            ' grade-only clear lands here whether the chart is on or off. Trace: a count of 4 with
            ' the chart off reads the CASE4 keys, not the CASE8 ones. Case 8 therefore only ever
            ' sees counts of 2 and 3.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE4", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE4", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE4", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE4", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                ' 24.3 and 23.7 are the only width defaults above 16. Both belong to branches that
                ' need more than three or four assessments.
                txtLogoWidth.Text = 24.3
            End If
        ElseIf (assessmentCount > 4) And (rdbBothActualAnConverted.Checked = False) And (chkShowOnlyGrade.Checked = False) Then
            ' Case 5 also ignores chkGraph. Case 3 and case 7 both stop at 4, so a count of 5 or
            ' more with the radio and grade-only clear can reach no branch but this one. Trace: a
            ' count of 5 with the chart shown fails case 3 on "< 5" and matches here.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE5", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE5", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE5", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE5", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 23.7
            End If
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = True) Then
            ' Every earlier branch except case 1 needs chkShowOnlyGrade clear, so grade-only
            ' layouts with a count above 1 first get a match here. The radio button is not tested.
            ' Trace: a count of 2 with grade-only and the chart on reads the CASE6 keys whether
            ' the radio is set or not.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE6", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE6", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE6", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE6", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 15.4
            End If


        ElseIf (assessmentCount <= 4) And (chkGraph.Checked = False) And (chkShowOnlyGrade.Checked = False) And (rdbBothActualAnConverted.Checked = False) Then
            ' Only an upper bound is tested, so after case 1 takes 0 and 1, counts of 2 to 4 reach
            ' this branch when the chart, grade-only and radio are all clear. A negative count
            ' with those three options clear also lands here.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE7", conReg, Nothing)
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE7", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE7", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE7", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 15.4
            End If
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And (rdbBothActualAnConverted.Checked = True) _
            And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = False) Then
            ' Case 8 is the chart-off counterpart of case 2. Case 7 cannot take it because case 7
            ' needs the radio button clear.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE8", conReg, Nothing)
            ' Trace: a count of 3 with the radio set and both check boxes clear fails case 2 on
            ' the chart, case 3 on the radio, case 4 and case 5 on the count, case 6 on grade-only
            ' and case 7 on the radio. It then reads these CASE8 keys.
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE8", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE8", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE8", conReg, Nothing)
            ' The four defaults here are the same as case 7's, so in this branch only the saved
            ' text tells the two chart-off layouts apart.
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 15.4
            End If
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = False) Then
            ' Case 9 closes the grade-only layouts. For a count of zero or more, every combination
            ' of the three options has reached some branch by here.
            txtLogoHeight.Text = getFormSettings(Me.Name, "LOGO_HEIGHT_CASE9", conReg, Nothing)
            ' Trace: a count of 2 with grade-only on and the chart off fails case 6 on the chart
            ' test and reads these CASE9 keys. The radio button plays no part here either.
            txtLogoWidth.Text = getFormSettings(Me.Name, "LOGO_WIDTH_CASE9", conReg, Nothing)
            txtLogoLeft.Text = getFormSettings(Me.Name, "LOGO_LEFT_CASE9", conReg, Nothing)
            txtLogoTop.Text = getFormSettings(Me.Name, "LOGO_TOP_CASE9", conReg, Nothing)
            If String.IsNullOrWhiteSpace(txtLogoTop.Text) Then
                txtLogoTop.Text = 0
            End If
            If String.IsNullOrWhiteSpace(txtLogoLeft.Text) Then
                txtLogoLeft.Text = 2
            End If
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) Then
                txtLogoHeight.Text = txtLogoPlaceHolder.Text
            End If
            If String.IsNullOrWhiteSpace(txtLogoWidth.Text) Then
                txtLogoWidth.Text = 15.4
            End If
        End If

    End Sub

    ''' <summary>
    ''' Saves the current chart placement under the CASEn keys of the active layout, using the same
    ''' branch order as the logo loader. Box text is written as typed, with no number check, so a
    ''' blank box stores a blank value.
    ''' </summary>
    Private Sub saveGraphSavedAndDefaultValues()
        ' A count of 0 or 1 writes the CASE1 keys whatever the options are, so at those counts
        ' every combination of the check boxes and the radio button shares one saved chart
        ' placement.
        If (assessmentCount = 0) Or (assessmentCount = 1) Then
            ' Each key is written in its own call with the box text passed directly, so one case's
            ' keys are stored one after another rather than as a single unit.
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE1", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE1", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE1", txtGraphWidth.Text, conReg, Nothing)
            ' The placeholder height comes from txtGraphHeightPholder, a separate box from
            ' txtGraphHeight, so the two heights are stored under different keys and can differ.
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE1", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And (rdbBothActualAnConverted.Checked = True) And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = True) Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE2", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE2", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE2", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE2", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 5) And (rdbBothActualAnConverted.Checked = False) And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = True) Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE3", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE3", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE3", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE3", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 3) And (rdbBothActualAnConverted.Checked = True) And (chkShowOnlyGrade.Checked = False) Then
            ' Like the logo loader's case 4, this test ignores chkGraph. Trace: a count of 4 with
            ' the radio set and the chart off writes GRAPH_*_CASE4, the same keys that a count of
            ' 4 with the chart on uses.
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE4", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE4", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE4", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE4", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 4) And (rdbBothActualAnConverted.Checked = False) And (chkShowOnlyGrade.Checked = False) Then
            ' Trace: a count of 7 with the radio and grade-only clear fails case 3 on "< 5" and
            ' writes the CASE5 keys here, whatever chkGraph shows.
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE5", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE5", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE5", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE5", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = True) Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE6", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE6", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE6", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE6", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount <= 4) And (chkGraph.Checked = False) And (chkShowOnlyGrade.Checked = False) And (rdbBothActualAnConverted.Checked = False) Then
            ' This branch runs only with chkGraph clear, yet it still stores whatever the chart
            ' boxes hold under the CASE7 keys.
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE7", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE7", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE7", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE7", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And (rdbBothActualAnConverted.Checked = True) _
            And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = False) Then
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE8", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE8", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE8", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE8", txtGraphHeightPholder.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = False) Then
            ' As in case 7, the chart is off in this branch. The text in the chart boxes is still
            ' written as typed under the CASE9 keys.
            SaveFormSettings(Me.Name, "GRAPH_LEFT_CASE9", txtGraphLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_HEIGHT_CASE9", txtGraphHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_WIDTH_CASE9", txtGraphWidth.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "GRAPH_PLACEHOLDER_HEIGHT_CASE9", txtGraphHeightPholder.Text, conReg, Nothing)

        End If
    End Sub
    ''' <summary>
    ''' Saves the photo placement for the active layout and also sets studPhotoColNo, so the column
    ''' changes on every save. If no branch matches, only the check after the chain can change the
    ''' column.
    ''' </summary>
    Private Sub saveStudentPhotoSavedAndDefaultValues()
        ' Every branch assigns studPhotoColNo before its four saves. The check after the chain
        ' needs a count of 5 or more, so a count of 0 or 1 always ends with column 5 and the CASE1
        ' keys.
        If (assessmentCount = 0) Or (assessmentCount = 1) Then
            studPhotoColNo = 5
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE1", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE1", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE1", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE1", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And (rdbBothActualAnConverted.Checked = True) And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = True) Then
            ' Cases 1, 2, 3, 5 and 6 all choose column 5. Only cases 4, 7, 8 and 9 pick a
            ' different column here.
            studPhotoColNo = 5
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE2", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE2", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE2", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE2", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 5) And (rdbBothActualAnConverted.Checked = False) And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = True) Then
            studPhotoColNo = 5
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE3", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE3", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE3", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE3", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 3) And (rdbBothActualAnConverted.Checked = True) And (chkShowOnlyGrade.Checked = False) Then
            ' Case 4 puts the photo in column 11, while the other layouts with the chart shown use
            ' 5.
            studPhotoColNo = 11

            ' Trace: a count of 4 with the radio set keeps 11, because the check after the chain
            ' needs a count of at least 5. A count of 5 or more with the radio set also ends at
            ' 11, but only from this line, since that later check needs the radio clear.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE4", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE4", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE4", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE4", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 4) And (rdbBothActualAnConverted.Checked = False) And (chkShowOnlyGrade.Checked = False) Then
            studPhotoColNo = 5
            ' Trace: a count of 5 with the chart shown fails case 3 on "< 5", so the photo
            ' placement for that layout is stored under these CASE5 keys.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE5", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE5", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE5", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE5", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = True) Then
            studPhotoColNo = 5
            ' The radio button is not tested here. A grade-only layout with the chart on writes
            ' the CASE6 keys whether or not rdbBothActualAnConverted is set.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE6", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE6", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE6", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE6", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount <= 4) And (chkGraph.Checked = False) And (chkShowOnlyGrade.Checked = False) And (rdbBothActualAnConverted.Checked = False) Then
            ' The layouts without the chart that are not grade-only (cases 7 and 8) put the photo
            ' in column 15. Grade-only without the chart (case 9) uses 12.
            studPhotoColNo = 15
            ' Trace: a count of 2 with the chart, grade-only and radio all clear sets column 15
            ' and writes the CASE7 keys. The check after the chain cannot change that, because
            ' case 7 never admits a count above 4.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE7", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE7", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE7", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE7", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (assessmentCount < 4) And (rdbBothActualAnConverted.Checked = True) _
            And (chkShowOnlyGrade.Checked = False) And (chkGraph.Checked = False) Then
            studPhotoColNo = 15
            ' Case 8 only admits counts of 2 and 3, so the 15 chosen here is never replaced by the
            ' check after the chain.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE8", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE8", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE8", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE8", txtPhotoWidth.Text, conReg, Nothing)
        ElseIf (assessmentCount > 1) And (chkShowOnlyGrade.Checked = True) And (chkGraph.Checked = False) Then
            studPhotoColNo = 12
            ' Trace: a count of 3 with grade-only on and the chart off keeps column 12 and writes
            ' the CASE9 keys. Only counts of 5 or more with the radio clear lose the 12.
            SaveFormSettings(Me.Name, "STUD_PHOTO_TOP_CASE9", txtPhotoTop.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_LEFT_CASE9", txtPhotoLeft.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_HEIGHT_CASE9", txtPhotoHeight.Text, conReg, Nothing)
            SaveFormSettings(Me.Name, "STUD_PHOTO_WIDTH_CASE9", txtPhotoWidth.Text, conReg, Nothing)
        End If

        ' This must stay after the case chain because it overrides the column the cases chose.
        ' With 6 assessments and both the radio button and grade-only clear, case 5 sets 5 and
        ' this line turns it into 11, yet the keys saved are still the CASE5 ones. Grade-only
        ' layouts with 5 or more assessments and the radio button clear also end at 11 instead of
        ' 5 or 12.
        If (assessmentCount >= 5) And (rdbBothActualAnConverted.Checked = False) Then
            ' A count of 4 or less never reaches this line, so every low-count layout keeps the
            ' column its own branch chose.
            studPhotoColNo = 11
        End If
    End Sub
End Class
