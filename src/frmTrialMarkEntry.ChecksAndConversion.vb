' Checks an Excel worksheet of trial marks against the entry grid before import, and clears stored
' conversion results that depend on the selected course, term and trial. validImport runs each
' sheet check in turn. It gathers one message line per failed check into the shared strError field
' and highlights the offending cells in the sheet itself. delConversionChecking must run before
' deleteConversion, because it sets the PexistConvert and TexistConvert flags and the PValues list
' that deleteConversion reads. deleteConversion and UpdtUploadMark take the caller's transaction,
' so their changes commit or roll back together, while the combo box handlers refill the dependent
' lists when course or part changes.
Imports System.Data.OleDb

Partial Public Class frmTrialMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "General Function"
    ''' <summary>
    ''' Returns True when any mark is below zero, and colours each such cell red and bold so the
    ''' user can find it. For the part matching gcnstPart1Id the marks are in column D; otherwise
    ''' column C is checked only when entryMethod is "M", so other entry methods always pass. Val
    ''' reads a leading number, so "-3.5" gives -3.5 and is flagged, while text such as "abc" gives
    ''' 0 and is not flagged here.
    ''' </summary>
    Private Function NegativeValuesChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim retVal As Object
        Dim fail As Integer = 0
        With xlSheet
            'Term 3
            If cboPart.Tag = gcnstPart1Id Then
                ' Rows 1 to 4 are the header, and the used range's row count is taken as the last
                ' row number, which holds when the used range starts at row 1; a 30-row range
                ' gives data rows 5 to 30.
                Dim len As Integer = xlSheet.UsedRange.Rows.Count
                For i = 5 To len
                    ' Empty cells are skipped, so a blank mark is never reported as negative.
                    If Not .Cells(i, 4).value Is Nothing Then
                        If Val(.Cells(i, 4).value) < 0 Then
                            .Range("D" & i).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i, 4).Font.Bold = True
                            fail = 1
                        End If
                    End If
                Next i

            ElseIf entryMethod = "M" Then
                Dim len As Integer = xlSheet.UsedRange.Rows.Count
                For i = 5 To len
                    If Not .Cells(i, 3).value Is Nothing Then
                        If Val(.Cells(i, 3).value) < 0 Then
                            .Range("C" & i).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i, 3).Font.Bold = True
                            fail = 1
                        End If
                    End If
                Next i
            End If
        End With
        ' The function has no declared return type, so the Boolean is returned as Object and the
        ' caller's If converts it back.
        If fail = 1 Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Applies only to the part matching gcnstPart1Id, where column C holds attendance; for any
    ''' other part it returns False without reading the sheet. Each data row must hold P or A in
    ''' either case. Any other text is made red and bold, an empty cell gets a red checker fill
    ''' instead because it has no text to colour, and either case makes the result True.
    ''' </summary>
    Private Function AttendanceChecking(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim retVal As Object
        Dim fail As Integer = 0
        With xlSheet
            'Term 3
            If cboPart.Tag = gcnstPart1Id Then
                Dim len As Integer = xlSheet.UsedRange.Rows.Count
                For i = 5 To len
                    If Not .Cells(i, 3).value Is Nothing Then
                        ' Comparison is exact, so "P " with a trailing space or "Present" fails.
                        If CStr(.Cells(i, 3).value) <> "P" And CStr(.Cells(i, 3).value) <> "A" And CStr(.Cells(i, 3).value) <> "a" And CStr(.Cells(i, 3).value) <> "p" Then
                            .Range("C" & i).Font.Color = ColorTranslator.ToOle(Color.Red)
                            .Cells(i, 3).Font.Bold = True
                            fail = 1
                        End If
                    Else
                        ' ColorIndex 3 is red in Excel's default palette.
                        .Range("C" & i).Interior.ColorIndex = 3
                        .Range("C" & i).Interior.Pattern = Microsoft.Office.Interop.Excel.XlPattern.xlPatternChecker
                        fail = 1
                    End If
                Next i
            End If
        End With

        If fail = 1 Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' Runs every check even after one fails, so the user sees all problems at once and all
    ''' offending cells are highlighted in a single pass. Returns True only when no check added a
    ''' line; otherwise the header plus the collected lines go to uMsgE and False is returned. The
    ''' max-mark message quotes txtMaxMark.Text as it stands at the time of the check.
    ''' </summary>
    Private Function validImport(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim header = "Importing violated "
        ' strError is shared state, so it is cleared here to drop messages left by an earlier
        ' import.
        strError = String.Empty
        If misMatchInRowCount(xlSheet) Then
            strError = strError & "* Mismatch in Row count " & vbNewLine
        End If

        If misMatchInColumnCount(xlSheet) Then
            strError = strError & "* Mismatch in Column count " & vbNewLine
        End If

        If mismatchInStudentName(xlSheet) Then
            strError = strError & "* Mismatch in student name " & vbNewLine
        End If

        If checkDecimalMark(xlSheet) Then
            strError = strError & "* Non Numeric values not allowed " & vbNewLine
        End If

        If decimalPlaceGreaterThan2(xlSheet) Then
            strError = strError & "* Decimal place must be less than or equal to 2" & vbNewLine
        End If

        If maxMarkChecking(xlSheet) Then
            strError = strError & "* Mark  must be less than or equal to " & txtMaxMark.Text & vbNewLine
        End If

        If NegativeValuesChecking(xlSheet) Then
            strError = strError & "* Negative values not allowed " & vbNewLine
        End If

        If AttendanceChecking(xlSheet) Then
            strError = strError & "* Only 'P' and 'A' values allowed in attendance column " & vbNewLine
        End If

        If Not String.IsNullOrEmpty(strError) Then
            uMsgE(header & vbNewLine & strError)
            Return False
        End If

        Return True
    End Function

    ''' <summary>
    ''' Counts grid rows up to the first one whose third cell (index 2) is empty, treating that as
    ''' the end of the student list. The count is then compared with the sheet's used rows minus the
    ''' four header rows. Example: 25 filled grid rows match a 29-row used range, while a 28-row
    ''' range gives True, a mismatch.
    ''' </summary>
    Private Function misMatchInRowCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim retVal As Object
        Dim len As Integer = 0
        For i = 0 To dgvTrialMarkEntry.Rows.Count - 1
            ' Nothing and empty text both end the count, so rows after a gap are not counted.
            If String.IsNullOrEmpty(dgvTrialMarkEntry.Rows(i).Cells(2).Value) Then
                Exit For
            Else
                len = len + 1
            End If
        Next
        If len <> xlSheet.UsedRange.Rows.Count - 4 Then
            retVal = True
        Else
            retVal = False
        End If
        Return retVal
    End Function

    ''' <summary>
    ''' The grid has more columns than the sheet: six more for the part matching gcnstPart1Id and
    ''' seven more for other parts. A 12-column grid therefore needs 6 used sheet columns for that
    ''' part, or 5 otherwise; True means the counts differ.
    ''' </summary>
    Private Function misMatchInColumnCount(ByVal xlSheet As Microsoft.Office.Interop.Excel.Worksheet)
        Dim retVal As Object
        If cboPart.Tag = gcnstPart1Id Then
            If (dgvTrialMarkEntry.Columns.Count - 6) <> xlSheet.UsedRange.Columns.Count Then
                retVal = True
            Else
                retVal = False
            End If
        Else
            If (dgvTrialMarkEntry.Columns.Count - 7) <> xlSheet.UsedRange.Columns.Count Then
                retVal = True
            Else
                retVal = False
            End If
        End If
        Return retVal
    End Function

#End Region

#Region "Data"
    ''' <summary>
    ''' Deletes stored conversion results for the selected course and term, for the part matching
    ''' gcnstPart1Id only, within the caller's transaction. Periodic results are deleted only when
    ''' PexistConvert is set, and term results only when TexistConvert is set. In each group, child
    ''' rows go before their parents (mark details, marks, finals; then assessments, terms,
    ''' overall), so no row is left referring to a parent already removed.
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As System.Data.OleDb.OleDbTransaction)
        Dim cmd As New System.Data.OleDb.OleDbCommand
        If cboPart.Tag = gcnstPart1Id Then
            Dim strQuery As String
            Dim foundRows() As DataRow

            'Periodic Conversion
            Dim dtTPAFinalMarkDetId As New DataTable
            Dim dtTPAFinalMarkId As New DataTable
            Dim dtTPAFinalId As New DataTable
            If PexistConvert = True Then
                dtTPAFinalMarkDetId = New DataTable
                dtTPAFinalMarkId = New DataTable
                dtTPAFinalId = New DataTable

                ' The joins reach each periodic final of the course and term through its subject,
                ' limited to the ids in PValues. PexistConvert is only set after PValues holds at
                ' least one id, so the In list is never empty here.
                strQuery = "Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId FROM " _
&
                                "((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) " _
&
                                "On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = " _
&
                                "USAPeriodicAssessmentFinalMark.PAFinalId) INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = " _
&
                                "USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = " _
&
                                "USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = " _
&
                                "USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) " _
&
                                "WHERE (((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") " _
&
                                "And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))"
                ' The joins can repeat an id across many rows, so ToTable(True, column) reduces
                ' each id column to distinct values before anything is deleted.
                dt = getDataTable(strQuery, conSchool, tranObj)
                dtTPAFinalMarkDetId = dt.DefaultView.ToTable(True, "PAFinalMarkDetId")
                dtTPAFinalMarkId = dt.DefaultView.ToTable(True, "PAFinalMarkId")
                dtTPAFinalId = dt.DefaultView.ToTable(True, "PAFinalId")
                ' Each id gets its own deleteRecords call, with a condition built from that id.
                For i = 0 To dtTPAFinalMarkDetId.Rows.Count - 1
                    'Periodic Conversion markdet
                    deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtTPAFinalMarkDetId.Rows(i)("PAFinalMarkDetId"), conSchool, tranObj)
                Next
                For i = 0 To dtTPAFinalMarkId.Rows.Count - 1
                    'Periodic Conversion mark
                    deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtTPAFinalMarkId.Rows(i)("PAFinalMarkId"), conSchool, tranObj)
                Next
                For i = 0 To dtTPAFinalId.Rows.Count - 1
                    'Periodic Conversion 
                    deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtTPAFinalId.Rows(i)("PAFinalId"), conSchool, tranObj)
                Next
            End If

            'Term Conversion
            Dim strTFinalAssessmentId As New DataTable
            Dim strTFinalTermId As New DataTable
            Dim strTFinalId As New DataTable
            Dim strTTermId As New Data.DataTable
            If TexistConvert = True Then
                strTFinalAssessmentId = New DataTable
                strTFinalTermId = New DataTable
                strTFinalId = New DataTable

                ' Reads the final conversion rows of the course for every term. The term filter is
                ' applied afterwards in memory, so the same table can also show whether an overall
                ' record is shared with another term.
                strQuery = "Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId,USACourseFinalTerm.TermId From " _
&
                             "USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On " _
&
                             "USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = " _
&
                             "USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) On " _
&
                             "USACoursePart.CoursePartId = USACourseSubject.CoursePartId Where (((USACoursePart.CourseId) =" & cboCourse.SelectedValue & ")) "
                dt = getDataTable(strQuery, conSchool, tranObj)
                ' If no row belongs to the selected term, the three id tables stay empty and the
                ' loops below delete nothing.
                foundRows = dt.Select("TermId=" & cboTerm.SelectedValue)
                If foundRows.Count > 0 Then
                    strTTermId = foundRows.CopyToDataTable
                    strTFinalAssessmentId = strTTermId.DefaultView.ToTable(True, "FinalAssessmentId")
                    strTFinalTermId = strTTermId.DefaultView.ToTable(True, "FinalTermId")
                    strTFinalId = strTTermId.DefaultView.ToTable(True, "FinalId")
                End If
                'Term Conversion assessments
                For i = 0 To strTFinalAssessmentId.Rows.Count - 1
                    deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & strTFinalAssessmentId.Rows(i)("FinalAssessmentId"), conSchool, tranObj)
                Next
                'Term conversion term
                For i = 0 To strTFinalTermId.Rows.Count - 1
                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & strTFinalTermId.Rows(i)("FinalTermId"), conSchool, tranObj)
                Next
                'Term Conversion Overall - Delete only when no conversion of another term exists
                For i = 0 To strTFinalId.Rows.Count - 1
                    ' dt is the snapshot taken before the deletions above, so an overall record
                    ' survives when it still has a row for a different term. Example: FinalId 7
                    ' with rows for terms 1 and 2, deleting term 2, finds the term 1 row and keeps
                    ' FinalId 7.
                    foundRows = dt.Select("FinalId=" & strTFinalId.Rows(i)("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                    If foundRows.Count = 0 Then
                        deleteRecords("USACourseFinalOverAll", "FinalId=" & strTFinalId.Rows(i)("FinalId"), conSchool, tranObj)
                    End If
                Next
            End If
        End If
    End Sub

    ''' <summary>
    ''' Decides whether conversion results depend on the marks being saved, sets PexistConvert and
    ''' TexistConvert to match, and asks the user to confirm when either is set. Returns False only
    ''' when the user answers No. For parts other than gcnstPart1Id, both flags stay False and it
    ''' returns True at once. Its queries run on conSchool outside any transaction.
    ''' </summary>
    Private Function delConversionChecking() As Boolean
        Dim cmd As New System.Data.OleDb.OleDbCommand
        ' Both flags are reset on every call, so an earlier check cannot leave deleteConversion
        ' acting on old values.
        PexistConvert = False
        TexistConvert = False
        If cboPart.Tag = gcnstPart1Id Then
            Dim strQuery As String
            Dim result As DialogResult
            Dim dt As New DataTable

            PValues = String.Empty
            Dim PId As String = String.Empty
            ' Selects the periodic assessments of the course and term that use the selected
            ' assessment and include the selected trial. These ids form PValues, which both the
            ' periodic check and the periodic deletion use.
            strQuery = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId From USACoursePeriodicAssessment INNER Join USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                            Where (((USACoursePeriodicAssessment.CourseId) =" & cboCourse.SelectedValue & ") And ((USACoursePeriodicAssessment.AssessmentId) =  
                            (SELECT USACourseSubjectAssessment.AssessmentId FROM USACourseSubjectAssessment WHERE (((USACourseSubjectAssessment.CourseSubjectAssessmentId)=" & cboAssessment.SelectedValue & "))) )
                            And ((USACoursePeriodicAssessment.TermId) =" & cboTerm.SelectedValue & ") And ((USACoursePeriodicAssessmentDet.TrialId) =" & cboTrial.SelectedValue & ")) "
            dt = getDataTable(strQuery, conSchool, Nothing)

            If dt.Rows.Count > 0 Then
                For i = 0 To dt.Rows.Count - 1
                    PValues = PValues & dt.Rows(i)("PeriodicAssessmentId") & ","
                Next
                ' Example: ids 4 and 9 build "4,9,", which becomes "4,9" after the trailing comma
                ' is trimmed, ready for the SQL In list.
                PValues = PValues.TrimEnd(","c)
                strQuery = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & "))" & " And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

                cmd = New System.Data.OleDb.OleDbCommand(strQuery, conSchool)
                ' ExecuteScalar returns Nothing when the query yields no row, so any matching
                ' periodic final sets the flag.
                If cmd.ExecuteScalar IsNot Nothing Then
                    PexistConvert = True
                End If
            End If

            ' Term conversion is considered only when a final setting exists for this assessment,
            ' term and trial. Then any stored term final of the course for this term sets
            ' TexistConvert.
            strQuery = "Select USACourseFinalSetting.FinalSettingId From USACourseFinalSetting INNER Join USACourseFinalSettingDet On USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId 
                            Where (((USACourseFinalSetting.CourseSubjectAssessmentId) =" & cboAssessment.SelectedValue & ") And ((USACourseFinalSettingDet.TrialId) =" & cboTrial.SelectedValue & ") And ((USACourseFinalSetting.TermId) =" & cboTerm.SelectedValue & ")) "
            dt = getDataTable(strQuery, conSchool, Nothing)

            If dt.Rows.Count > 0 Then
                ' PId holds query text, not an id.
                PId = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ")) "

                cmd = New System.Data.OleDb.OleDbCommand(PId, conSchool)
                If cmd.ExecuteScalar IsNot Nothing Then
                    TexistConvert = True
                End If
            End If

            ' Only the answer Yes returns True when conversion results exist; with neither flag
            ' set, no prompt is shown.
            If PexistConvert = True Or TexistConvert = True Then
                result = MessageBox.Show("Corresponding conversion mark details will be deleted. Do you want continue ?", cnstFormCaption, MessageBoxButtons.YesNo, MessageBoxIcon.Question)
                If result = DialogResult.Yes Then
                    Return True
                Else
                    Return False
                End If
            End If
            Return True
        End If
        Return True
    End Function

    ''' <summary>
    ''' Sets status "N" on the upload rows of the selected division, subject, term and trial, within
    ''' the caller's transaction. Only rows with no SubSubjectId are changed. When an option subject
    ''' is chosen, meaning anything other than gEnumOptionSubject.None, only rows with that
    ''' SubjectId are changed.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As System.Data.OleDb.OleDbTransaction)
        Dim strOption As String = " AND USAUploadMark.SubSubjectId Is Null "
        Dim cmd As New System.Data.OleDb.OleDbCommand
        If cboOption.SelectedValue <> gEnumOptionSubject.None Then
            strOption = strOption & "AND ((USAUploadMark.SubjectId)= " & cboOption.SelectedValue & " )"
        End If
        ' The doubled quotes put the literal "N" into the SQL text.
        Dim strQuery As String = "UPDATE USAUploadMark SET USAUploadMark.UploadStatus = ""N"" WHERE (((USAUploadMark.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USAUploadMark.CourseSubjectId)=" & cboSubject.SelectedValue & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & strOption & ")"
        cmd = New System.Data.OleDb.OleDbCommand(strQuery, conSchool, tranObj)
        cmd.ExecuteNonQuery()
    End Sub

#End Region

#Region "Event"

    ''' <summary>
    ''' Initialises the screen, then enables Save and Delete according to isActionAvailable for this
    ''' form's caption. Any exception message goes to errorTrap.
    ''' </summary>
    Private Sub frmTrialMarkEntry_Load(sender As Object, e As System.EventArgs) Handles MyBase.Load
        Try
            'Screen Initialise
            init()

            btnSave.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.SaveAction)
            btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Cascades only when cboCourse itself has focus, so index changes raised while code refills
    ''' lists or focus is elsewhere do nothing. The lists refill from division down to trial, then
    ''' initSet runs, the max mark is cleared and focus returns to the course list.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            ' ActiveControl can be Nothing, for example while the form is still loading, and this
            ' check avoids reading Name from it.
            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboCourse") Then
                    If (cboCourse.SelectedValue <> Nothing) Then
                        'Course
                        fillDivision()
                        fillPart()
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initSet()

                        uTxtClear(txtMaxMark)
                        cboCourse.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Same focus guard as the course handler, but division is left alone and the lists refill from
    ''' subject down to trial, because they depend on the part.
    ''' </summary>
    Private Sub cboPart_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles cboPart.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If (Me.ActiveControl.Name = "cboPart") Then
                    If cboPart.SelectedValue <> Nothing Then
                        fillSubject()
                        fillOptionSubject()
                        fillAssessment()
                        fillTerm()
                        fillTrial()
                        initSet()

                        uTxtClear(txtMaxMark)
                        cboPart.Focus()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#End Region

End Class
