' Checks whether marks already exist at both sub-subject and subject level, loads grade bands for
' the current grade type, and after an upload resets USAUploadMark rows and sets Finalised to 'Y'
' on USAUserPowerFinal and its tool, option and sub-subject rows. Every routine reads the form's
' term, trial, assessment, course and part combos and shared fields such as courseSubid,
' divisionId, courseSubjectTrialId, optSubId and SubSubjectId, so those must be set before any
' call. All SQL runs on conSchool inside the OleDbTransaction passed in, so the caller commits or
' rolls back the whole set of changes together. Results go back through form state too:
' existConvert and dt are overwritten here for other form code to read.
Imports System.Data.OleDb

Imports System.Threading.Thread
Imports System.ComponentModel

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Returns True when the selected term, trial, assessment and division do not yet have both
    ''' sub-subject mark entries and subject mark entries for courseSubid. It returns False, and
    ''' leaves existConvert True, only when both levels already hold rows. Both queries use the
    ''' caller's transaction, so they also see rows that transaction has written but not yet
    ''' committed.
    ''' </summary>
    Private Function SubSubjectConversionChecking(ByVal tranObj As OleDbTransaction) As Boolean


        Dim cmd As New OleDbCommand

        ' Cleared first so a True left by an earlier call cannot carry over when the current
        ' selection has no data.
        existConvert = False


        'Check Sub Subject Mark Calculation have been made.
        Dim dtExistSub As New DataTable
        ' Sub-subject level: walks assessment → trial → sub-subject trial → sub-subject entry →
        ' entry-by → detail rows, filtered by course subject, assessment, division, trial and term
        ' taken from the combos' SelectedValue.
        Dim qrySubSub As String = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntry.CourseSubjectId, USACourseSubjectTrial.CourseSubjectAssessmentId, USASubSubjectTrialEntryBy.DivisionId, USACourseSubjectTrial.TrialId, USACourseSubSubjectTrial.SubjectId
                    from ((((USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN USASubSubjectTrialMarkEntryDet ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId 
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & divisionId & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & "))"
        dtExistSub = getDataTable(qrySubSub, conSchool, tranObj)


        'Check Subject Mark Calculation have been made.
        Dim dtExist As DataTable
        ' Subject level uses the same five filters on the trial mark entry chain. The grade table
        ' is LEFT JOINed, so detail rows with no matching grade still count.
        Dim qry As String = "SELECT USATrialMarkEntry.TrialEntryId, USATrialEntryBy.TrialEntryById, USATrialMarkEntryDet.TrialEntryDetId, USATrialEntryBy.EntryDate, USATrialEntryBy.StaffId, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Description
                    FROM USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                    WHERE (((USATrialMarkEntry.CourseSubjectId)=" & courseSubid & ") AND ((USATrialMarkEntry.TermId)=" & cboTerm.SelectedValue & ") AND ((USATrialEntryBy.DivisionId)=" & divisionId & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & "))"

        dtExist = getDataTable(qry, conSchool, tranObj)

        ' Both counts must be non-zero. If only one level has rows, e.g. 4 sub-subject rows and 0
        ' subject rows, existConvert stays False and the function returns True.
        If dtExistSub.Rows.Count > 0 And dtExist.Rows.Count > 0 Then
            existConvert = True
        End If

        ' The return value is the inverse of existConvert, so True means the conversion has not
        ' been made yet.
        If existConvert Then
            Return False
        Else
            Return True
        End If

    End Function

    ''' <summary>
    ''' Fills the form-level dt with GradeId, name, point and percentage range for every grade of
    ''' gradeTypeId.
    ''' </summary>
    Private Sub getGrade(ByVal tranObj As OleDbTransaction)

        ' getPartId runs first on the same transaction, before gradeTypeId is read into the grade
        ' query below.
        getPartId(tranObj)

        Dim qry = "Select GradeId,USAGradeMaster.GradeName, USAGradeMaster.GradePoint, USAGradeMaster.MinPercentage, USAGradeMaster.MaxPercentage  FROM USAGradeMaster WHERE USAGradeMaster.GradeTypeId=" & gradeTypeId
        ' Replaces dt. Any earlier grade table held there is dropped.
        dt = getDataTable(qry, conSchool, tranObj)

    End Sub

    ''' <summary>
    ''' Runs after marks are uploaded. It sets UploadStatus "N" on the matching USAUploadMark rows,
    ''' finalises the matching USAUserPowerFinal row, then sets Finalised 'Y' on tool, option or
    ''' sub-subject rows whose LockDate has passed. TempTool is a comma-separated list of ToolIds
    ''' spliced directly into IN ( ). VB string equality treats Nothing and "" alike, so leaving it
    ''' out means no tool filter.
    ''' </summary>
    Private Sub UpdtUploadMark(ByVal tranObj As OleDbTransaction, Optional ByVal TempTool As String = Nothing)

        ' Seeded with a condition that is always true, so the optional clauses below can be
        ' appended without checking whether one came before.
        Dim UploadQ As String = "And 1=1"
        Dim cmdUpload As New OleDbCommand

        ' A positive optSubId narrows the upload reset to that optional subject.
        If optSubId > 0 Then
            UploadQ = UploadQ & "And ((USAUploadMark.SubjectId)= " & optSubId & " )"
        End If

        ' A positive SubSubjectId narrows it further to one sub-subject. Both clauses can apply
        ' together.
        If SubSubjectId > 0 Then
            UploadQ = UploadQ & "And ((USAUploadMark.SubSubjectId)= " & SubSubjectId & " )"
        End If



        '------------Update the USAUploadMark's UploadStatus as "N" where matched with the trialMarkEntry
        Dim qryUpload As String
        ' No tool list: every upload row for the division, course subject, term and trial passing
        ' UploadQ is reset. With TempTool "3,5" the other branch adds ToolId IN (3,5), so only
        ' those tools' rows change.
        If TempTool = "" Then
            qryUpload = "UPDATE USAUploadMark Set USAUploadMark.UploadStatus = ""N"" " &
                            "WHERE (((USAUploadMark.DivisionId)=" & divisionId & ") And ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") And ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") And ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & UploadQ & ")"

        Else
            qryUpload = "UPDATE USAUploadMark Set USAUploadMark.UploadStatus = ""N"" " &
                            "WHERE (((USAUploadMark.DivisionId)=" & divisionId & ") And ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") And USAUploadMark.ToolId IN (" & TempTool & ")" & " And ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") And ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") " & UploadQ & ")"
        End If
        ' Runs on the shared transaction, so the reset is undone if the caller rolls back.
        cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
        cmdUpload.ExecuteNonQuery()
        '----------------------------------------------------------------------------------------------------------------


        Dim CourseQry As String = "And 1=1"
        ' The course clause is added only when the course combo holds a value other than -9999.
        ' The part clause below uses -99999 in the same way.
        If cboCourse.SelectedValue <> -9999 Then
            CourseQry = CourseQry & " AND ((USACoursePart.CourseId)= " & cboCourse.SelectedValue & " )"
        End If
        If cboPart.SelectedValue <> -99999 Then
            CourseQry = CourseQry & " AND ((USACoursePart.PartId)= " & cboPart.SelectedValue & " )"
        End If

        ' Looks for a USAUserPowerFinal row with Finalised 'T' and no LockDate for this course
        ' subject, division, assessment, term and trial. The part and course joins matter only
        ' when CourseQry adds filters.
        qryUpload = "SELECT USAUserPowerFinal.FinalId
                  FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) INNER JOIN USAUserPowerFinal ON USACourseSubjectTrial.CourseSubjectTrialId = USAUserPowerFinal.CourseSubjectTrialId
                  WHERE (((USAUserPowerFinal.CourseSubjectId)=" & courseSubid & ") And ((USAUserPowerFinal.LockDate) Is Null) AND ((USAUserPowerFinal.DivisionId)=" & divisionId & ") AND ((USAUserPowerFinal.Finalised)='T') " & CourseQry & " AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & "))"

        Dim dtFinalId = getDataTable(qryUpload, conSchool, tranObj)

        ' Only the first FinalId returned is switched to 'Y'. Any further matching rows are left
        ' as they are.
        If dtFinalId.Rows.Count > 0 Then

            qryUpload = "UPDATE USAUserPowerFinal SET Finalised='Y' WHERE USAUserPowerFinal.FinalId=" & dtFinalId.Rows(0).Item(0)
            cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
            cmdUpload.ExecuteNonQuery()

        End If


        ' Optional-subject path. Its updates are limited to option rows for optSubId and, when
        ' TempTool is set, to the listed tools.
        If optSubId > 0 Then 'OPTIONALSUBJECT

            If TempTool = "" Then
                ' The lock date is the server date formatted MM/dd/yyyy with the invariant culture
                ' and wrapped in #, the Access date literal form, so the day/month order does not
                ' depend on the machine's culture. Rows with a null LockDate fail the <= test and
                ' stay unchanged.
                qryUpload = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & optSubId & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"


                cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                cmdUpload.ExecuteNonQuery()


                ' Next, the option rows for this subject are finalised once their own LockDate has
                ' passed, whatever state the tool rows are in.
                qryUpload = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & optSubId & ") And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"


                cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                cmdUpload.ExecuteNonQuery()

                ' The parent final rows are updated only when isExistingRecord finds no option row
                ' with Finalised 'Y' for this division and course subject trial. This check spans
                ' all subjects, not just optSubId.
                If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ",
                                        " (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " &
                                        " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then


                    ' Every USAUserPowerFinal row for the division and trial whose LockDate has
                    ' passed is set to 'Y', not only the FinalId handled above.
                    qryUpload = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()
                End If

            Else

                ' Same as the tool update in the other branch, but limited to the ToolIds in
                ' TempTool.
                qryUpload = " UPDATE ( (USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)  SET  USAUserPowerFinalTool.Finalised = 'Y'
                          Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & TempTool & ")) And (USAUserPowerFinalOption.SubjectId = " & optSubId & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                cmdUpload.ExecuteNonQuery()

                ' Option and parent updates happen only when none of the listed tools for this
                ' subject is already 'Y' after the update above. If any listed tool row was just
                ' set to 'Y', the method stops here for this path.
                If Not isExistingRecord(" ((USAUserPowerFinal LEFT JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId)
                          LEFT JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId)",
                                        " (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" &
                                        " And (USAUserPowerFinalTool.ToolId IN (" & TempTool & ")) And (USAUserPowerFinalOption.SubjectId = " & optSubId & ") AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then

                    ' The option rows for optSubId are finalised under their own lock-date test,
                    ' matching the untooled branch.
                    qryUpload = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.SubjectId = " & optSubId & ") And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"


                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()

                    ' The same parent check as the untooled branch, nested so it runs only after
                    ' the tool check has passed.
                    If Not isExistingRecord(" USAUserPowerFinalOption INNER JOIN
                                              USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId ",
                                        " (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " &
                                        " AND (USAUserPowerFinalOption.Finalised = 'Y')", tranObj) Then


                        ' Parent rows are finalised by lock date exactly as in the earlier branch.
                        qryUpload = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                        cmdUpload.ExecuteNonQuery()
                    End If
                End If
            End If


        Else
            ' Path for no optional subject. It splits on whether a tool list was given and then on
            ' whether a sub-subject is selected.
            If TempTool = "" Then
                If SubSubjectId > 0 Then
                    ' Finalises only the selected sub-subject's row once its LockDate has passed.
                    ' Other sub-subjects under the same final row are left as they are.
                    qryUpload = "UPDATE USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId SET USAUserPowerFinalSubSubject.Finalised = 'Y'
                         Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  And (USAUserPowerFinalSubSubject.SubSubjectId = " & SubSubjectId & ") And USAUserPowerFinalSubSubject.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()

                    ' Every tool row for the division and trial is finalised by lock date, with no
                    ' tool filter.
                    qryUpload = " Update  USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()

                    ' Every option row for the division and trial is likewise finalised by lock
                    ' date, for all subjects.
                    qryUpload = " UPDATE   USAUserPowerFinalOption INNER JOIN
                                USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId  SET  USAUserPowerFinalOption.Finalised = 'Y'
                                Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    ' Built before execution like the other commands; it joins the same
                    ' transaction.
                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)

                    cmdUpload.ExecuteNonQuery()

                    ' The parent is finalised only when no sub-subject row is left with Finalised
                    ' <> 'Y'. SQL drops null comparisons, so rows whose Finalised is null do not
                    ' block this.
                    If Not isExistingRecord("USAUserPowerFinal INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId",
                                    " (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") " &
                                    " AND (USAUserPowerFinalSubSubject.Finalised <> 'Y')", tranObj) Then

                        ' Parent rows still need their own LockDate to have passed before they
                        ' change.
                        qryUpload = " UPDATE USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                        cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                        cmdUpload.ExecuteNonQuery()
                    End If

                Else
                    ' No sub-subject and no tool list: all tool rows, then the parent rows, are
                    ' finalised by lock date, with no check in between.
                    qryUpload = " Update  USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()

                    ' Runs unconditionally in this path. The only limit is the parent row's
                    ' LockDate.
                    qryUpload = " UPDATE USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()
                End If

            Else

                ' With a tool list but no optional subject, only the listed tools' rows for this
                ' division and trial are finalised.
                qryUpload = " Update  USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId   SET   USAUserPowerFinalTool.Finalised = 'Y'
                        Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalTool.ToolId IN (" & TempTool & ")) And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                cmdUpload.ExecuteNonQuery()

                ' As in the optional-subject path, the parent is updated only when no listed tool
                ' row is 'Y' after the update above.
                If Not isExistingRecord(" USAUserPowerFinalTool INNER Join
                          USAUserPowerFinal On USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId ",
                                            " (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")" &
                                            " And (USAUserPowerFinalTool.ToolId IN (" & TempTool & ")) AND (USAUserPowerFinalTool.Finalised = 'Y')", tranObj) Then


                    ' Parent rows are finalised under the same lock-date rule as every other
                    ' branch.
                    qryUpload = " UPDATE   USAUserPowerFinal
                                    SET   Finalised = 'Y' 
                                    Where (USAUserPowerFinal.DivisionId = " & divisionId & ") And (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"

                    cmdUpload = New OleDbCommand(qryUpload, conSchool, tranObj)
                    cmdUpload.ExecuteNonQuery()
                End If
            End If
        End If

    End Sub


End Class
