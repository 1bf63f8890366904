' Builds an XML file of per-trial assessment marks for the students in dtUpload, then passes it to
' toWeb under the label "Assessment Mark Entry Upload". A first query checks that any marks exist
' for the admission numbers in studAdmnNo and the selected term and trials. Then each student's
' marks are read and split by trial, in assessment and trial order. Each trial's marks are padded
' with blank rows for course subjects the student has no entry for, converted to the configured
' scale and graded, and ranked within the division, both overall and per subject. The results are
' written as a Students/Student/Marks/Subject tree under C:\LORRATRA\TOWEB. The method reads
' cboTrial, cboTerm, cboDivision and cboCourse, the studAdmnNo list and dtUpload, so they must be
' filled before it is called.
Imports System.Data.OleDb

Partial Public Class frmUploadToWeb
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works in three stages: a gate query, then the whole file written inside Try/Finally, then
    ''' the upload and a report. The old file is deleted before the gate query runs. So when no
    ''' marks match, the message is shown and no XML file is left in the folder at all.
    ''' </summary>
    Private Sub getData()
        '---------------------------------------------------------------------------------------------------------
        '---------XML Generation
        Dim dtTemp As New DataTable
        ' condition starts as Nothing, and VB's & operator treats that as an empty string, so the
        ' first append below yields only the TrialId clause.
        Dim selectQuery, condition, trialCondition, assessOrg As String
        ' dtSubjId is reused several times. It holds the USAStudentOptions row that maps an "O"
        ' course subject to the subject this student has on record.
        Dim dtSubjId As New DataTable
        Dim dtGradeMaster As New DataTable
        ' dtCourseSubjSub lists every course subject the selected course, term and trials expect.
        ' It is used to pad a student's marks and, by row position, to decide which rows receive
        ' the totals.
        Dim dtCourseSubjSub As New DataTable
        Dim dtDivision As New DataTable
        ' dtLastRank and dtSubLastRank each hold the single matching ranking row copied out for
        ' the current student.
        Dim dtLastRank As New DataTable
        Dim dtSubLastRank As New DataTable
        ' dtSubBlank holds the per-subject ranking list for the whole division, one row per
        ' student, ordered by total descending.
        Dim dtSubBlank As New DataTable
        Dim divisionCondition As String = "1=1" 'This is to check condition if class is specified
        ' subRowCount holds the index of the padding row just appended to dtAssWise.
        Dim subRowCount As Integer = 0
        Dim installationId As String
        ' Reset so that the success check at the end of the method reacts only to a value set
        ' during this run.
        uploadStatus = 0

        'Folder LORRATRA
        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA") = False Then
            ' The output path below requires both folders. Creating them first lets
            ' XmlWriter.Create open the file without a missing-directory error.
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA")
        End If
        'Folder TOWEB
        If FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB") = False Then
            ' CreateDirectory would also create the parent folder. The separate check above just
            ' keeps the two steps explicit.
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB")
        End If
        ' Fixed output path. Every run overwrites the same file, which is then handed to toWeb at
        ' the end.
        Dim xmlFilePath As String = "C:\LORRATRA\TOWEB\RALLERELAssessment.xml"
        Dim xmlWriterSettings As New System.Xml.XmlWriterSettings

        ' Indent and IndentChars give four-space nesting. CloseOutput makes disposing the writer
        ' also close the file stream it opened. OmitXmlDeclaration leaves the file without an XML
        ' declaration line.
        With xmlWriterSettings
            .Indent = True
            .IndentChars = ("    ")
            .CloseOutput = True
            .OmitXmlDeclaration = True
        End With

        'Delete Existing XML
        If Dir(xmlFilePath) <> "" Then Kill(xmlFilePath)

        ' getTrialId runs before the trial filters are built. Those filters read cboTrial.Tag as
        ' the body of an IN (...) list whenever the trial combo holds -9999 or -9998.
        getTrialId()
        ' Adds a DivisionId filter to divisionCondition only when the division combo holds
        ' something other than -9999.
        If cboDivision.SelectedValue <> -9999 Then
            divisionCondition = divisionCondition & " AND  USATrialEntryBy.DivisionId=" & cboDivision.SelectedValue
        End If

        ' A single trial id gives an equality test. For -9999 or -9998, the ids come from
        ' cboTrial.Tag instead. The two branches cover every value, so condition always gains
        ' exactly one TrialId clause.
        If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
            condition = condition & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
        ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
            condition = condition & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
        End If

        ' Gate query. It lists the distinct mark rows for all admission numbers in studAdmnNo,
        ' restricted to the selected term, the chosen trials and assessments flagged
        ' ConsiderPromotion 'y'. The LEFT JOIN to USAGradeMaster keeps marks that have no grade
        ' id. Only its row count is used, at the If below.
        selectQuery = "SELECT DISTINCT USASubjectMaster.SubjectName, USATrialMaster.TrialName, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " &
        "USACourseSubjectTrial.MaxMark, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubjectMaster.SubjectStatus, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion, " &
        "USACourseSubjectTrial.TermId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USATermMaster.TermName" & vbCrLf &
                               "FROM USATermMaster INNER JOIN (USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                                "INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) " &
                                "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster " &
                                "ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & vbCrLf &
                               "WHERE USATrialMarkEntryDet.AdmissionNo IN (" & studAdmnNo & ")  " & condition & " AND USACourseSubjectAssessment.ConsiderPromotion='y' AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & vbCrLf &
            "ORDER BY USACourseSubject.SlOrder"

        ' These accumulators and strings are declared outside every loop and keep their values
        ' between students and trials. That is why conMark is cleared after each subject row and
        ' the totals are cleared at the end of each trial.
        Dim xmlWriter As System.Xml.XmlWriter
        Dim acTotal, acPerc, conMark, conPerc, conTotal, conPercTotal, acTotalMaxMark As Double
        Dim totalMaxMark1 As Integer
        Dim termGrade, conGrade, conTotalGrade As String
        Dim schoolId, absentChar, convertMaxMark, divRank, termsGrade, trialNameOrg As String
        ' If no mark rows exist for the selection, the user gets an error message, no XML is
        ' produced, toWeb is not called and uploadStatus stays 0.
        If getDataTable(selectQuery, conSchool, ).Rows.Count = 0 Then
            uMsgE("No data for specified condition")
        Else

            ' Create opens the file at once. The Finally block must dispose the writer so that the
            ' file handle is released even when an exception occurs.
            xmlWriter = Xml.XmlWriter.Create(xmlFilePath, xmlWriterSettings)
            ' There is no Catch, so an exception still propagates after the writer is disposed.
            ' toWeb then never runs, and a partly written file may remain.
            Try

                ' Root element. It is closed once, after every student has been processed.
                xmlWriter.WriteStartElement("Students")

                ' One pass per row of dtUpload. Each pass is independent: queries are rebuilt from
                ' the row's AdmissionNo, and students with no mark rows get no Student element.
                For i As Integer = 0 To dtUpload.Rows.Count - 1
                    condition = "" 'This is to check condition if class is specified
                    ' Rebuilds the same TrialId clause as above. condition was just cleared, so it
                    ' does not grow with each student.
                    If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                        condition = condition & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
                    ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                        condition = condition & " And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
                    End If
                    ' Same joins as the gate query, but for one admission number. It also selects
                    ' TrialOrder and AssessmentOrder, which the trial sort below needs. Rows come
                    ' back in SlOrder, the course subject order.
                    selectQuery = "SELECT DISTINCT USASubjectMaster.SubjectName, USATrialMaster.TrialName, USATrialMarkEntryDet.AdmissionNo, USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, " &
                           "USACourseSubjectTrial.MaxMark, USATrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubjectMaster.SubjectStatus, USACourseSubjectTrial.TrialId, USACourseSubjectAssessment.ConsiderPromotion, " &
                           "USACourseSubjectTrial.TermId, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder, USATermMaster.TermName, USACourseSubjectTrial.TrialOrder, USACourseSubjectAssessment.AssessmentOrder" & vbCrLf &
                                   "FROM USATermMaster INNER JOIN (USATrialMaster INNER JOIN ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " &
                                    "INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) AND (USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId)) " &
                                    "ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN ((USATrialEntryBy INNER JOIN USATrialMarkEntryDet ON USATrialEntryBy.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) LEFT JOIN USAGradeMaster " &
                                    "ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId) ON USATermMaster.TermId = USACourseSubjectTrial.TermId" & vbCrLf &
                                   "WHERE (((USATrialMarkEntryDet.AdmissionNo)=" & dtUpload.Rows(i).Item("AdmissionNo") & ")  " & condition & " AND ((USACourseSubjectAssessment.ConsiderPromotion)='y') AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue &
                        "))" & vbCrLf & "ORDER BY USACourseSubject.SlOrder"
                    '---------------------------------------------------------------------------

                    dtMarks = getDataTable(selectQuery, conSchool, )
                    ' Only students with mark rows produce a Student element. The rest are skipped
                    ' without any output.
                    If dtMarks.Rows.Count <> 0 Then

                        'Add all columns into dtMarks
                        dtMarks.Columns.Add("A_Total")
                        ' Columns added by name only are String-typed, so the numbers stored in
                        ' them later are kept as text. They are added to dtMarks before any
                        ' per-trial copy, so every dtAssWise made by CopyToDataTable has them too.
                        dtMarks.Columns.Add("A_Perc")
                        dtMarks.Columns.Add("A_Termgrade")
                        dtMarks.Columns.Add("A_MaxMark")
                        '----------------------------------------------
                        dtMarks.Columns.Add("con_Mark")
                        dtMarks.Columns.Add("con_Perc")
                        dtMarks.Columns.Add("con_Grade")
                        dtMarks.Columns.Add("con_MaxMark")

                        dtMarks.Columns.Add("con_TotalMark") 'Only for consider Totals
                        dtMarks.Columns.Add("con_TotalPerc")
                        dtMarks.Columns.Add("con_TotalGrade")
                        dtMarks.Columns.Add("totalMaxMark")

                        ' The two rank columns are filled by the division and subject ranking
                        ' sections. A row keeps DBNull here if the student is not found in the
                        ' ranking list.
                        dtMarks.Columns.Add("DivisionTotalRank")
                        dtMarks.Columns.Add("SubjectTotalRank")

                        ' Cleared per student. Inside the trial loop it is also cleared after each
                        ' trial.
                        acTotalMaxMark = 0.0

                        ' Every row of dtMarks has the same admission number because the query
                        ' filtered on one, so row 0 provides the student's Id attribute.
                        schoolId = dtMarks.Rows(0)("AdmissionNo")
                        '---------------------------------------------------------------------------
                        absentChar = getParams("USA_ABSENT_CHARACTER", conReg, )
                        '---------------------------------------------------------------------------
                        selectQuery = "Select SValue FROM Params WHERE (SKey = 'INSTALLATION-ID')"
                        ' Runs directly on conReg, which must already be open for ExecuteScalar to
                        ' work. The first column of the first Params row becomes the SectionId
                        ' attribute. It is fetched again for every student.
                        installationId = CType(New OleDbCommand(selectQuery, conReg).ExecuteScalar, String)
                        '---------------------------------------------------------------------------
                        xmlWriter.WriteStartElement("Student")
                        ' The Student element carries two attributes: Id, which is the admission
                        ' number, and SectionId, which is the installation value read above.
                        xmlWriter.WriteStartAttribute("Id")
                        xmlWriter.WriteValue(schoolId)
                        xmlWriter.WriteEndAttribute()
                        xmlWriter.WriteStartAttribute("SectionId")
                        xmlWriter.WriteValue(installationId)
                        xmlWriter.WriteEndAttribute()

                        '------Start for Trails-----------
                        dtTrial = dtMarks.DefaultView.ToTable(True, "TrialId", "TrialName", "AssessmentOrder", "TrialOrder")
                        ' Trials come out ordered by AssessmentOrder and then TrialOrder. Each
                        ' trial becomes one Marks element in that order.
                        dtTrial.DefaultView.Sort = "AssessmentOrder ASC, TrialOrder ASC"
                        ' Sorting only changes the view. ToTable copies the rows in sorted order,
                        ' so indexing dtTrial.Rows follows the sort.
                        dtTrial = dtTrial.DefaultView.ToTable

                        'End Sort
                        For j As Integer = 0 To dtTrial.Rows.Count - 1 'start For of Course Subject Trail Wise
                            ' Rows of dtMarks for the current trial only.
                            Dim drTrialWise() As DataRow
                            ' The filter compares TrialId numerically, using the id taken from
                            ' dtTrial.
                            drTrialWise = dtMarks.Select("TrialId=" & dtTrial.Rows(j)("TrialId"))
                            ' dtTrial was built from dtMarks, so each TrialId has at least one row
                            ' and this test always passes. That keeps the Marks start and end tags
                            ' balanced, because the end tag is written outside the If.
                            ' CopyToDataTable would throw on an empty array.
                            If drTrialWise.Count > 0 Then
                                ' The copy keeps dtMarks' schema, including the added calculation
                                ' columns, so they can be written per trial without touching
                                ' dtMarks.
                                dtAssWise = drTrialWise.CopyToDataTable
                                'Get Assessment Shortname
                                selectQuery = "Select DISTINCT USAAssessmentMaster.AssessmentName, USAAssessmentMaster.AssessmentShort, USACourseSubjectTrial.TrialId, USATrialMaster.TrialName" & vbCrLf &
                                                "From USATrialMaster INNER JOIN ((USAAssessmentMaster INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId" & vbCrLf &
                                                "WHERE ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(j)("TrialId") & ")"
                                ' Reads row 0, so at least one assessment must be linked to the
                                ' trial. If several assessment names share the trial, the first
                                ' row returned is used.
                                assessOrg = getDataTable(selectQuery, conSchool, ).Rows(0)("AssessmentShort")
                                assessOrg = replaceWaste(assessOrg)
                                ' trialCondition is built the same way as condition and is used
                                ' only in the course-subject query below.
                                trialCondition = ""
                                If cboTrial.SelectedValue <> -9999 And cboTrial.SelectedValue <> -9998 Then
                                    trialCondition = trialCondition & " And USACourseSubjectTrial.TrialId=" & cboTrial.SelectedValue
                                ElseIf cboTrial.SelectedValue = -9999 Or cboTrial.SelectedValue = -9998 Then
                                    trialCondition = trialCondition & "  And USACourseSubjectTrial.TrialId IN (" & cboTrial.Tag & ")"
                                End If

                                '-----------------Gemerating coursesubjId and other details in case if the student has less number of subjects in USATrialMarkEntry------------
                                selectQuery = "SELECT DISTINCT USACourseSubject.CourseSubjectId, USASubjectMaster.SubjectName,USASubjectMaster.ShortName, USASubjectMaster.SubjectStatus, USACourseSubject.SlOrder  " &
                                      " FROM (USASubjectMaster INNER JOIN ((USACoursePart  INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " &
                                      "INNER JOIN (USAAssessmentMaster  INNER JOIN USACourseSubjectAssessment ON USAAssessmentMaster.AssessmentId = USACourseSubjectAssessment.AssessmentId) ON  " &
                                      "USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId =  " &
                                      "USACourseSubject.SubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  " &
                                          "USACourseSubjectTrial.CourseSubjectAssessmentId WHERE USACoursePart.CourseId=" & cboCourse.SelectedValue & " AND USACoursePart.PartId= " & gcnstPart1Id & " " & trialCondition & " And TermId=" & cboTerm.SelectedValue & " and ConsiderPromotion='Y' " &
                                          " GROUP BY USACourseSubject.CourseSubjectId,USASubjectMaster.SubjectName,USASubjectMaster.ShortName,USACourseSubject.SlOrder, USASubjectMaster.SubjectStatus ORDER BY USACourseSubject.SlOrder,USASubjectMaster.SubjectName "
                                ' Lists every course subject for the selected course, part
                                ' gcnstPart1Id, term and trials where ConsiderPromotion is 'Y',
                                ' ordered by SlOrder and then name.
                                dtCourseSubjSub = getDataTable(selectQuery, conSchool, )
                                ' Pads dtAssWise. Any expected course subject with no mark row for
                                ' this student gets a row holding only SubjectName, SubjectStatus,
                                ' CourseSubjectId and SlOrder.
                                For blkVar As Integer = 0 To dtCourseSubjSub.Rows.Count - 1
                                    ' For example, if the course expects subjects 11, 12 and 13
                                    ' but the student has marks only for 11 and 13, one row for 12
                                    ' is appended with Mark and Attendance left as DBNull.
                                    If dtAssWise.Select("CourseSubjectId=" & dtCourseSubjSub.Rows(blkVar)("CourseSubjectId")).Count = 0 Then
                                        ' The row count is taken before Rows.Add, so it is the
                                        ' index of the row about to be appended.
                                        subRowCount = dtAssWise.Rows.Count 'getting row count
                                        ' Rows.Add with no values appends a row whose columns are
                                        ' DBNull unless they have defaults.
                                        dtAssWise.Rows.Add()

                                        dtAssWise.Rows(subRowCount)("SubjectName") = dtCourseSubjSub.Rows(blkVar)("SubjectName")
                                        dtAssWise.Rows(subRowCount)("SubjectStatus") = dtCourseSubjSub.Rows(blkVar)("SubjectStatus")
                                        dtAssWise.Rows(subRowCount)("CourseSubjectId") = dtCourseSubjSub.Rows(blkVar)("CourseSubjectId")
                                        dtAssWise.Rows(subRowCount)("SlOrder") = dtCourseSubjSub.Rows(blkVar)("SlOrder")

                                    End If
                                Next
                                'Run sorting once in order to sub subjects got assigned randomly.
                                dtAssWise.DefaultView.Sort = "SlOrder ASC"
                                ' Padding rows are appended at the end. Re-sorting by SlOrder puts
                                ' them back in course order before totals, ranks and XML output.
                                dtAssWise = dtAssWise.DefaultView.ToTable
                                ' Cleared per trial so that a student who is not found in the
                                ' division ranking gets an empty DivisionTotalRank element.
                                divRank = ""
                                '-----------------Generating CoursesubjId and other details in case if the student has less number of subjects in USATrialMarkEntry------------

                                '----------------------------------------------------------------------------------------------------------
                                'dtAssWise : Convert Marks
                                convertMaxMark = getParams("UASASSESSMENTCONVERTIONMARK", conReg, )
                                ' Counts every subject row, padding rows included. Each row counts
                                ' as one convertMaxMark towards the converted total maximum.
                                Dim totalMaxMark As Integer = dtAssWise.Rows.Count
                                ' Converts each subject's mark to the convertMaxMark scale and
                                ' grades it.
                                For k As Integer = 0 To dtAssWise.Rows.Count - 1

                                    'Only for A
                                    If Not IsDBNull(dtAssWise.Rows(k)("Mark")) Then 'Marks is Null should not proceed for Conversion
                                        ' Rows whose Mark is DBNull skip conversion. conMark is
                                        ' then still 0 from the reset below. For example, Mark 18,
                                        ' MaxMark 25 and convertMaxMark 20 give 18 / 25 * 20 =
                                        ' 14.4 before twoDecimal.
                                        conMark = (Val(dtAssWise.Rows(k)("Mark")) / Val(dtAssWise.Rows(k)("MaxMark"))) * convertMaxMark
                                        ' The result is passed through twoDecimal before it is
                                        ' stored and reused.
                                        conMark = twoDecimal(conMark)
                                    End If

                                    'Find Percentage for B on Conversion Marks
                                    If conMark = 0 Then
                                        ' A zero converted mark gets grade "E" without a grade
                                        ' lookup. This includes padding rows and rows with a null
                                        ' Mark, because conMark was reset to 0.
                                        conPerc = 0
                                        conGrade = "E"
                                    Else
                                        ' With the figures above, (14.4 / 20) * 100 = 72, and
                                        ' ourRound receives 72.
                                        conPerc = ourRound((conMark / convertMaxMark) * 100) 'Find Conversion (B Marks) percentage
                                        Dim gradeTable As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                        Dim gradeField As String = "GradeName"
                                        ' Looks up the grade band for the course whose percentage
                                        ' range contains conPerc. The part id in this filter is
                                        ' the literal 1.
                                        Dim gradeWhere As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & conPerc & " And MaxPercentage >= " & conPerc & ""
                                        ' getValue returns the GradeName of the matching
                                        ' USAGradeMaster row, joined through the course part's
                                        ' grade type.
                                        conGrade = CType(getValue(gradeTable, gradeField, gradeWhere, , ), String)
                                    End If
                                    ' Every row receives converted values, padding rows included,
                                    ' so con_Mark is never DBNull when the totals are summed.
                                    dtAssWise.Rows(k)("con_Mark") = conMark
                                    dtAssWise.Rows(k)("con_Perc") = conPerc
                                    dtAssWise.Rows(k)("con_Grade") = conGrade
                                    dtAssWise.Rows(k)("con_MaxMark") = convertMaxMark
                                    ' conMark lives outside the loop. Clearing it here stops a
                                    ' null-mark row from inheriting the previous subject's
                                    ' converted mark.
                                    conMark = 0

                                Next 'End dtAssWise

                                'For conTotal, conPerc, conGrade, conMaxMark
                                totalMaxMark1 = (totalMaxMark * convertMaxMark)
                                ' Adds up every row's converted mark, applying twoDecimal after
                                ' each addition.
                                For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                    ' For example, with 5 rows and convertMaxMark 20,
                                    ' totalMaxMark1 is 100. Converted marks of 14.4, 16, 0, 12.5
                                    ' and 18 give conTotal 60.9.
                                    If Not IsDBNull(dtAssWise.Rows(m)("con_Mark")) Then
                                        conTotal = conTotal + Val(dtAssWise.Rows(m)("con_Mark"))
                                        conTotal = twoDecimal(conTotal)
                                    End If
                                Next
                                ' A zero total gets "E" without a lookup and avoids dividing zero
                                ' by the maximum.
                                If conTotal = 0 Then
                                    conPercTotal = 0
                                    conTotalGrade = "E"
                                Else
                                    ' conTotal divided by totalMaxMark1, times 100: 60.9 / 100 *
                                    ' 100 = 60.9, which goes to ourRound. The grade is then looked
                                    ' up the same way as for single subjects.
                                    conPercTotal = Convert.ToDecimal(ourRound((conTotal / totalMaxMark1) * 100))
                                    Dim gradeTable As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                    Dim gradeField As String = "GradeName"
                                    Dim gradeWhere As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & conPercTotal & " And MaxPercentage >= " & conPercTotal & ""
                                    conTotalGrade = CType(getValue(gradeTable, gradeField, gradeWhere, , ), String)
                                End If
                                For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                    ' Totals are stored only on rows whose CourseSubjectId matches
                                    ' the row at the same index in dtCourseSubjSub. Both tables
                                    ' are ordered by SlOrder, so the match depends on the padded
                                    ' marks lining up with the expected subject list. Row 0 is
                                    ' read back when the totals are written.
                                    If dtAssWise.Rows(m)("CourseSubjectId") = dtCourseSubjSub.Rows(m)("CourseSubjectId") Then
                                        dtAssWise.Rows(m)("con_TotalMark") = conTotal
                                        dtAssWise.Rows(m)("con_TotalPerc") = conPercTotal
                                        dtAssWise.Rows(m)("con_TotalGrade") = conTotalGrade
                                        dtAssWise.Rows(m)("totalMaxMark") = totalMaxMark1
                                    End If
                                Next

                                'To find the A totals
                                For n As Integer = 0 To dtAssWise.Rows.Count - 1
                                    'Termly Totals for A's and percentage and grade
                                    If Not IsDBNull(dtAssWise.Rows(n)("Mark")) Then
                                        ' For example, 18/25 and 40/50 plus one padding row give
                                        ' acTotal 58 and acTotalMaxMark 75, so acPerc comes from
                                        ' ourRound(77.33…).
                                        acTotal = acTotal + Val(dtAssWise.Rows(n)("Mark"))
                                        acTotalMaxMark = acTotalMaxMark + Val(dtAssWise.Rows(n)("MaxMark"))
                                    End If
                                Next
                                ' A zero raw total gets "E" without a grade lookup.
                                If acTotal = 0 Then
                                    acPerc = 0
                                    termGrade = "E"
                                Else
                                    acPerc = ourRound((acTotal / acTotalMaxMark) * 100)
                                    Dim gradeTable As String = "USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid "
                                    Dim gradeField As String = "GradeName"
                                    Dim gradeWhere As String = "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & acPerc & " And MaxPercentage >= " & acPerc & ""
                                    termGrade = CType(getValue(gradeTable, gradeField, gradeWhere, , ), String)

                                End If
                                For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                    ' The same positional match as for the converted totals
                                    ' decides which rows get the A_ columns.
                                    If dtAssWise.Rows(m)("CourseSubjectId") = dtCourseSubjSub.Rows(m)("CourseSubjectId") Then
                                        dtAssWise.Rows(m)("A_Total") = acTotal
                                        dtAssWise.Rows(m)("A_Perc") = acPerc
                                        dtAssWise.Rows(m)("A_Termgrade") = termGrade
                                        dtAssWise.Rows(m)("A_MaxMark") = acTotalMaxMark

                                    End If
                                Next
                                'Get DivisionTotalRank
                                If cboDivision.SelectedValue <> -9999 Then
                                    ' Per-student totals for the selected division, term and
                                    ' current trial. Each total is the sum of Mark / MaxMark * 100
                                    ' over ConsiderPromotion subjects, so every subject weighs the
                                    ' same whatever its maximum. The highest total comes first.
                                    selectQuery = " SELECT A.AdmissionNo, A.TotalMark  ,Name" & vbCrLf &
                                                     "FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark" & vbCrLf &
                                                            "	FROM (((((USATrialMarkEntry           " & vbCrLf &
                                                            "	INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)" & vbCrLf &
                                                             "   INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)" & vbCrLf &
                                                             "	INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)" & vbCrLf &
                                                             "	INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf &
                                                             "	INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf &
                                                             "	INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " & vbCrLf &
                                                           "	WHERE  DivisionId=" & cboDivision.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(j)("TrialId") & " " & vbCrLf &
                                        " 	AND USACourseSubjectAssessment.ConsiderPromotion='Y'" & vbCrLf &
                                        "   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A" & vbCrLf &
                                        "   GROUP BY A.AdmissionNo, A.TotalMark,Name" & vbCrLf &
                                        "   ORDER BY A.TotalMark DESC;"
                                    ' A string Rank column is added to the result to hold each
                                    ' student's position.
                                    dtDivision = getDataTable(selectQuery, conSchool, )
                                    dtDivision.Columns.Add("Rank")
                                    Dim compareMark As Decimal
                                    Dim rank As Integer = 1
                                    If dtDivision.Rows.Count > 0 Then
                                        ' compareMark starts at the top total, so the first
                                        ' non-null row is given rank 1.
                                        If Not IsDBNull(dtDivision.Rows(0)("TotalMark")) Then compareMark = CDec(dtDivision.Rows(0)("TotalMark")) 'Student A

                                        For v As Integer = 0 To dtDivision.Rows.Count - 1
                                            If Not IsDBNull(dtDivision.Rows(v)("TotalMark")) Then
                                                ' Dense ranking: equal totals share a rank, and each
                                                ' new lower total adds exactly one. Totals of 450,
                                                ' 450 and 430 give ranks 1, 1 and 2. Rows with a
                                                ' null total get no rank.
                                                If compareMark = dtDivision.Rows(v)("TotalMark") Then
                                                    dtDivision.Rows(v)("Rank") = rank
                                                Else
                                                    compareMark = dtDivision.Rows(v)("TotalMark")
                                                    rank = rank + 1
                                                    dtDivision.Rows(v)("Rank") = rank
                                                End If
                                            End If
                                        Next
                                    End If
                                    Dim dtStudCount As New DataTable
                                    ' Counts the students whose DivisionID is
                                    ' cboDivision.SelectedValue and stores the count in the
                                    ' class-level studentCount.
                                    selectQuery = "SELECT Count(*) AS StudCount FROM Students WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & "));"
                                    dtStudCount = getDataTable(selectQuery, conSchool, )
                                    If dtStudCount.Rows.Count > 0 Then
                                        studentCount = dtStudCount.Rows(0).Item("StudCount")
                                    End If

                                    Dim drLastRank() As DataRow
                                    ' The filter compares AdmissionNo numerically against the
                                    ' current student's number.
                                    drLastRank = dtDivision.Select("AdmissionNo=" & dtUpload.Rows(i).Item("AdmissionNo"))
                                    ' A student with no marks in this trial is missing from the
                                    ' ranking. divRank then stays empty and DivisionTotalRank
                                    ' stays DBNull.
                                    If drLastRank.Count > 0 Then ' to avoid error on rows is not initialized
                                        dtLastRank = drLastRank.CopyToDataTable
                                        ' The same division rank is copied onto every subject row,
                                        ' and also into divRank, which goes into the Marks
                                        ' element.
                                        For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                            If Not IsDBNull(dtLastRank.Rows(0)("TotalMark")) Then
                                                If dtLastRank.Rows(0)("AdmissionNo") = dtUpload.Rows(i).Item("AdmissionNo") Then
                                                    dtAssWise.Rows(m)("DivisionTotalRank") = dtLastRank.Rows(0)("Rank")
                                                    divRank = dtLastRank.Rows(0)("Rank")
                                                End If
                                            End If
                                        Next
                                    End If
                                Else
                                    ' When the division combo holds -9999, the ranking is still
                                    ' done within a division: the one the student belongs to,
                                    ' looked up from Students.
                                    Dim dtDivSelect As New DataTable
                                    Dim admDivision As Integer = 0
                                    dtDivSelect = getDataTable("SELECT Students.AdmissionNo, Students.Name, Students.DivisionID, Divisions.Description " &
                                                         "FROM Students INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID where Students.AdmissionNo= " & dtUpload.Rows(i).Item("AdmissionNo") & "", conSchool, )
                                    If dtDivSelect.Rows.Count > 0 Then
                                        ' If the admission number has no Students/Divisions row,
                                        ' this whole ranking block is skipped and divRank stays
                                        ' empty.
                                        admDivision = dtDivSelect.Rows(0).Item("DivisionID")

                                        ' The same ranking query as the branch above, filtered on
                                        ' the student's own division instead of the combo's.
                                        selectQuery = " SELECT A.AdmissionNo, A.TotalMark  ,Name" & vbCrLf &
                                                             "FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark" & vbCrLf &
                                                                    "	FROM (((((USATrialMarkEntry           " & vbCrLf &
                                                                    "	INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)" & vbCrLf &
                                                                     "   INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf &
                                                                     "	INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " & vbCrLf &
                                                                   "	WHERE  DivisionId=" & admDivision & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(j)("TrialId") & " " & vbCrLf &
                                                " 	AND USACourseSubjectAssessment.ConsiderPromotion='Y'" & vbCrLf &
                                                "   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A" & vbCrLf &
                                                "   GROUP BY A.AdmissionNo, A.TotalMark,Name" & vbCrLf &
                                                "   ORDER BY A.TotalMark DESC;"
                                        dtDivision = getDataTable(selectQuery, conSchool, )
                                        ' The ranking steps below repeat the branch above.
                                        dtDivision.Columns.Add("Rank")
                                        Dim compareMark As Decimal
                                        Dim rank As Integer = 1
                                        If dtDivision.Rows.Count > 0 Then
                                            If Not IsDBNull(dtDivision.Rows(0)("TotalMark")) Then compareMark = CDec(dtDivision.Rows(0)("TotalMark")) 'Student A

                                            For v As Integer = 0 To dtDivision.Rows.Count - 1
                                                If Not IsDBNull(dtDivision.Rows(v)("TotalMark")) Then
                                                    If compareMark = dtDivision.Rows(v)("TotalMark") Then
                                                        dtDivision.Rows(v)("Rank") = rank
                                                    Else
                                                        compareMark = dtDivision.Rows(v)("TotalMark")
                                                        rank = rank + 1
                                                        dtDivision.Rows(v)("Rank") = rank
                                                    End If
                                                End If
                                            Next
                                        End If
                                        Dim dtStudCount As New DataTable
                                        ' studentCount is set with the same count query as in the
                                        ' first branch.
                                        selectQuery = "SELECT Count(*) AS StudCount FROM Students WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & "));"
                                        dtStudCount = getDataTable(selectQuery, conSchool, )
                                        If dtStudCount.Rows.Count > 0 Then
                                            studentCount = dtStudCount.Rows(0).Item("StudCount")
                                        End If

                                        Dim drLastRank() As DataRow
                                        drLastRank = dtDivision.Select("AdmissionNo=" & dtUpload.Rows(i).Item("AdmissionNo"))
                                        If drLastRank.Count > 0 Then ' to avoid error on rows is not initialized
                                            dtLastRank = drLastRank.CopyToDataTable
                                            For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                                If Not IsDBNull(dtLastRank.Rows(0)("TotalMark")) Then
                                                    If dtLastRank.Rows(0)("AdmissionNo") = dtUpload.Rows(i).Item("AdmissionNo") Then
                                                        dtAssWise.Rows(m)("DivisionTotalRank") = dtLastRank.Rows(0)("Rank")
                                                        divRank = dtLastRank.Rows(0)("Rank")
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                End If

                                'To Find SubjectTotalRank
                                If cboDivision.SelectedValue <> -9999 Then
                                    ' Gives each subject row the student's rank among the
                                    ' division's students for that subject in the current trial.
                                    For k As Integer = 0 To dtAssWise.Rows.Count - 1
                                        ' For "O" subjects, the rank is based on the SubjectId
                                        ' recorded for this student in USAStudentOptions under
                                        ' that course subject.
                                        If dtAssWise.Rows(k)("SubjectStatus").ToString = "O" Then
                                            dtSubjId = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus" & vbCrLf &
                                                        "FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId" & vbCrLf &
                                                        "WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(k)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & dtUpload.Rows(i).Item("AdmissionNo") & ")", conSchool, )
                                            ' When no option row exists, selectQuery is not
                                            ' rebuilt here, so the query run below is whatever
                                            ' selectQuery last held.
                                            If dtSubjId.Rows.Count > 0 Then
                                                Dim SubjectId As String = dtSubjId.Rows(0).Item("SubjectId")
                                                ' Sums Mark / MaxMark * 100 per student for the
                                                ' division and term. HAVING keeps only the student's
                                                ' option SubjectId and the current trial, and the
                                                ' list is ordered highest first.
                                                selectQuery = "SELECT Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) AS TotalMark, USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId" & vbCrLf &
                                                            "FROM ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbCrLf &
                                                            "WHERE (((Students.DivisionID)=" & cboDivision.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))" & vbCrLf &
                                                            "GROUP BY USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId, USACourseSubjectTrial.TrialId" & vbCrLf &
                                                            "HAVING (((USATrialEntryBy.SubjectId)=" & SubjectId & ") AND ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(j)("TrialId") & "))" & vbCrLf &
                                                            "ORDER BY Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) DESC"
                                            End If

                                        Else ' For sub subject
                                            ' For other subjects, the ranking covers mark entries
                                            ' for this CourseSubjectId only, using the same nested
                                            ' ranking query as the division total.
                                            Dim subjId As String = dtAssWise.Rows(k)("CourseSubjectId")
                                            selectQuery = " SELECT A.AdmissionNo, A.TotalMark  ,Name" & vbCrLf &
                                                             "FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark" & vbCrLf &
                                                                    "	FROM (((((USATrialMarkEntry           " & vbCrLf &
                                                                    "	INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)" & vbCrLf &
                                                                     "   INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf &
                                                                     "	INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf &
                                                                     "	INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " & vbCrLf &
                                                                   "	WHERE  DivisionId=" & cboDivision.SelectedValue & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(j)("TrialId") & vbCrLf &
                                         " 	AND USACourseSubjectAssessment.ConsiderPromotion='Y' AND USATrialMarkEntry.CourseSubjectId=" & subjId & vbCrLf &
                                        "   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A" & vbCrLf &
                                        "   GROUP BY A.AdmissionNo, A.TotalMark,Name" & vbCrLf &
                                        "   ORDER BY A.TotalMark DESC;"

                                        End If
                                        ' Runs the query built above for this row and ranks the
                                        ' results in the same dense way as the division ranking.
                                        dtSubBlank = getDataTable(selectQuery, conSchool, )
                                        dtSubBlank.Columns.Add("SubRank")
                                        Dim subTotCompareMark As Decimal
                                        Dim subRank As Integer = 1
                                        If dtSubBlank.Rows.Count > 0 Then
                                            ' The top row's total seeds the comparison, so the
                                            ' best score in the subject gets SubRank 1.
                                            If Not IsDBNull(dtSubBlank.Rows(0)("TotalMark")) Then subTotCompareMark = CDec(dtSubBlank.Rows(0)("TotalMark")) 'Student A

                                            For v As Integer = 0 To dtSubBlank.Rows.Count - 1
                                                If Not IsDBNull(dtSubBlank.Rows(v)("TotalMark")) Then
                                                    ' For example, subject totals of 95, 90, 90 and 80
                                                    ' give SubRanks 1, 2, 2 and 3.
                                                    If subTotCompareMark = dtSubBlank.Rows(v)("TotalMark") Then
                                                        dtSubBlank.Rows(v)("SubRank") = subRank
                                                    Else
                                                        subTotCompareMark = dtSubBlank.Rows(v)("TotalMark")
                                                        subRank = subRank + 1
                                                        dtSubBlank.Rows(v)("SubRank") = subRank
                                                    End If
                                                End If
                                            Next
                                            '-----------------------------
                                            Dim drSubLastRank() As DataRow
                                            ' Finds the current student's row by admission number.
                                            ' If none exists, SubjectTotalRank stays DBNull for
                                            ' this subject.
                                            drSubLastRank = dtSubBlank.Select("AdmissionNo=" & dtUpload.Rows(i).Item("AdmissionNo"))
                                            If drSubLastRank.Count > 0 Then
                                                dtSubLastRank = drSubLastRank.CopyToDataTable

                                                If Not IsDBNull(dtSubLastRank.Rows(0)("TotalMark")) Then
                                                    If dtSubLastRank.Rows(0)("AdmissionNo") = dtUpload.Rows(i).Item("AdmissionNo") Then
                                                        ' Only this subject row receives the rank, unlike
                                                        ' the division rank, which goes on every row.
                                                        dtAssWise.Rows(k)("SubjectTotalRank") = dtSubLastRank.Rows(0)("SubRank")

                                                    End If
                                                End If
                                            End If

                                        End If
                                    Next

                                Else
                                    ' With no division selected, subject ranks are computed within
                                    ' the student's own division, found through Students and
                                    ' Divisions.
                                    Dim dtSubDivSelect As New DataTable
                                    Dim admSubDivision As Integer = 0
                                    dtSubDivSelect = getDataTable("SELECT Students.AdmissionNo, Students.Name, Students.DivisionID, Divisions.Description " &
                                                         "FROM Students INNER JOIN Divisions ON Students.DivisionID = Divisions.DivisionID where Students.AdmissionNo= " & dtUpload.Rows(i).Item("AdmissionNo") & "", conSchool, )
                                    If dtSubDivSelect.Rows.Count > 0 Then
                                        ' If the student has no division row, the subject ranking
                                        ' is skipped for this trial.
                                        admSubDivision = dtSubDivSelect.Rows(0).Item("DivisionID")
                                        For k As Integer = 0 To dtAssWise.Rows.Count - 1
                                            If dtAssWise.Rows(k)("SubjectStatus").ToString = "O" Then
                                                dtSubjId = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus" & vbCrLf &
                                                        "FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId" & vbCrLf &
                                                        "WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(k)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & dtUpload.Rows(i).Item("AdmissionNo") & ")", conSchool, )
                                                If dtSubjId.Rows.Count > 0 Then
                                                    Dim SubjectId As String = dtSubjId.Rows(0).Item("SubjectId")
                                                    ' The same option-subject ranking query as above,
                                                    ' filtered on the student's own division.
                                                    selectQuery = "SELECT Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) AS TotalMark, USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId" & vbCrLf &
                                                            "FROM ((USASubjectMaster INNER JOIN ((USACourseSubject INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId = USATrialMarkEntry.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) INNER JOIN (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) ON USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId" & vbCrLf &
                                                            "WHERE (((Students.DivisionID)=" & admSubDivision & ") AND ((USACourseSubjectTrial.TermId)= " & cboTerm.SelectedValue & ") AND ((USACourseSubjectAssessment.ConsiderPromotion)='y'))" & vbCrLf &
                                                            "GROUP BY USATrialMarkEntryDet.AdmissionNo, Students.Name, USATrialEntryBy.SubjectId, USACourseSubjectTrial.TrialId" & vbCrLf &
                                                            "HAVING (((USATrialEntryBy.SubjectId)=" & SubjectId & ") AND ((USACourseSubjectTrial.TrialId)=" & dtTrial.Rows(j)("TrialId") & "))" & vbCrLf &
                                                            "ORDER BY Sum(USATrialMarkEntryDet.Mark/USACourseSubjectTrial.MaxMark*100) DESC"
                                                End If

                                            Else ' For sub subject
                                                ' Non-"O" subjects are ranked by CourseSubjectId
                                                ' within the student's division.
                                                Dim subjId As String = dtAssWise.Rows(k)("CourseSubjectId")
                                                selectQuery = " SELECT A.AdmissionNo, A.TotalMark  ,Name" & vbCrLf &
                                                                 "FROM (SELECT  USATrialMarkEntryDet.AdmissionNo,Name,SUM( ([USATrialMarkEntryDet].[Mark]/ [USACourseSubjectTrial].[MaxMark])*100 ) as TotalMark" & vbCrLf &
                                                                        "	FROM (((((USATrialMarkEntry           " & vbCrLf &
                                                                        "	INNER JOIN USATrialMarkEntryDet ON USATrialMarkEntry.TrialEntryId=USATrialMarkEntryDet.TrialEntryId)" & vbCrLf &
                                                                         "   INNER JOIN Students ON  USATrialMarkEntryDet.AdmissionNo=Students.AdmissionNo)" & vbCrLf &
                                                                         "	INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId=USACourseSubjectTrial.CourseSubjectTrialId)" & vbCrLf &
                                                                         "	INNER JOIN USACourseSubjectAssessment ON USACourseSubjectTrial.CourseSubjectAssessmentId=USACourseSubjectAssessment.CourseSubjectAssessmentId)" & vbCrLf &
                                                                         "	INNER JOIN USACourseSubject ON USACourseSubjectAssessment.CourseSubjectId=USACourseSubject.CourseSubjectId)" & vbCrLf &
                                                                         "	INNER JOIN USASubjectMaster ON USACourseSubject.SubjectId=USASubjectMaster.SubjectId " & vbCrLf &
                                                                       "	WHERE  DivisionId=" & admSubDivision & " AND USACourseSubjectTrial.TermId=" & cboTerm.SelectedValue & " AND USACourseSubjectTrial.TrialId=" & dtTrial.Rows(j)("TrialId") & " " & vbCrLf &
                                             " 	AND USACourseSubjectAssessment.ConsiderPromotion='Y' AND USATrialMarkEntry.CourseSubjectId=" & subjId & vbCrLf &
                                            "   GROUP BY USATrialMarkEntryDet.AdmissionNo,Name)  AS A" & vbCrLf &
                                            "   GROUP BY A.AdmissionNo, A.TotalMark,Name" & vbCrLf &
                                            "   ORDER BY A.TotalMark DESC;"

                                            End If
                                            ' The ranking and lookup below work the same way as in
                                            ' the selected-division branch.
                                            dtSubBlank = getDataTable(selectQuery, conSchool, )
                                            dtSubBlank.Columns.Add("SubRank")
                                            Dim subTotCompareMark As Decimal
                                            Dim subRank As Integer = 1
                                            If dtSubBlank.Rows.Count > 0 Then
                                                If Not IsDBNull(dtSubBlank.Rows(0)("TotalMark")) Then subTotCompareMark = CDec(dtSubBlank.Rows(0)("TotalMark")) 'Student A

                                                For v As Integer = 0 To dtSubBlank.Rows.Count - 1
                                                    If Not IsDBNull(dtSubBlank.Rows(v)("TotalMark")) Then
                                                        If subTotCompareMark = dtSubBlank.Rows(v)("TotalMark") Then
                                                            dtSubBlank.Rows(v)("SubRank") = subRank
                                                        Else
                                                            subTotCompareMark = dtSubBlank.Rows(v)("TotalMark")
                                                            subRank = subRank + 1
                                                            dtSubBlank.Rows(v)("SubRank") = subRank
                                                        End If
                                                    End If
                                                Next
                                                '------------------------
                                                Dim drSubLastRank() As DataRow
                                                ' Looks up the current student in this subject's
                                                ' ranking list.
                                                drSubLastRank = dtSubBlank.Select("AdmissionNo=" & dtUpload.Rows(i).Item("AdmissionNo"))
                                                If drSubLastRank.Count > 0 Then
                                                    dtSubLastRank = drSubLastRank.CopyToDataTable

                                                    If Not IsDBNull(dtSubLastRank.Rows(0)("TotalMark")) Then
                                                        If dtSubLastRank.Rows(0)("AdmissionNo") = dtUpload.Rows(i).Item("AdmissionNo") Then
                                                            dtAssWise.Rows(k)("SubjectTotalRank") = dtSubLastRank.Rows(0)("SubRank")

                                                        End If
                                                    End If
                                                End If
                                            End If
                                        Next

                                    End If
                                End If
                                ' DateTime.Now is converted to text by implicit conversion, so the
                                ' UploadedDate format follows the machine's current culture
                                ' settings.
                                Dim currentDate As String = DateTime.Now
                                ' The caption starts with the term combo's display text, passed
                                ' through replaceWaste.
                                termsGrade = cboTerm.Text
                                termsGrade = replaceWaste(termsGrade)
                                '-------------------------------------------------------------------------------------------
                                trialNameOrg = dtTrial.Rows(j)("TrialName")
                                ' The trial name from dtTrial is passed through replaceWaste like
                                ' the other caption parts.
                                trialNameOrg = replaceWaste(trialNameOrg)
                                '-------------------------------------------------------------------------------------------
                                xmlWriter.WriteStartElement("Marks")
                                ' Each Marks element opens with its upload time, its caption, the
                                ' converted maximum score and the division rank, in that order.
                                xmlWriter.WriteElementString("UploadedDate", currentDate)

                                ' Term text T, assessment short name A and trial name N produce
                                ' the caption "T , A , N".
                                xmlWriter.WriteElementString("Caption", termsGrade & " , " & assessOrg & " , " & trialNameOrg)

                                ' ConvertedMaxScore is the configured conversion maximum, the same
                                ' value each subject's mark was scaled to.
                                xmlWriter.WriteElementString("ConvertedMaxScore", convertMaxMark)
                                'calculate rank of students
                                xmlWriter.WriteElementString("DivisionTotalRank", divRank)

                                ' One Subject element per row of dtAssWise, padding rows included,
                                ' in SlOrder.
                                For m As Integer = 0 To dtAssWise.Rows.Count - 1
                                    xmlWriter.WriteStartElement("Subject")

                                    ' For "O" subjects, the name written is the one of the subject
                                    ' recorded for this student (schoolId holds the admission
                                    ' number). Without an option row, the course subject's own
                                    ' name is written unchanged.
                                    If dtAssWise.Rows(m)("SubjectStatus").ToString = "O" Then
                                        dtSubjId = getDataTable("SELECT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USAStudentOptions.CourseSubjectId, USAStudentOptions.AdmissionNo, USASubjectMaster.SubjectStatus" & vbCrLf &
                                                        "FROM USASubjectMaster INNER JOIN  USAStudentOptions ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId" & vbCrLf &
                                                        "WHERE (USAStudentOptions.CourseSubjectId = " & dtAssWise.Rows(m)("CourseSubjectId") & ") AND (USAStudentOptions.AdmissionNo = " & schoolId & ")", conSchool, )
                                        If dtSubjId.Rows.Count > 0 Then
                                            Dim subjectName As String = dtSubjId.Rows(0)("SubjectName")
                                            subjectName = replaceWaste(subjectName)
                                            xmlWriter.WriteElementString("SubjectName", subjectName)
                                        Else
                                            Dim subjectName As String = dtAssWise.Rows(m)("SubjectName")
                                            xmlWriter.WriteElementString("SubjectName", subjectName)
                                        End If

                                    Else
                                        Dim subjectName As String = dtAssWise.Rows(m)("SubjectName")
                                        subjectName = replaceWaste(subjectName)
                                        xmlWriter.WriteElementString("SubjectName", subjectName)
                                    End If
                                    ' A row with a Mark gets its full scores. ObtainedScore is
                                    ' written as "Mark/MaxMark", for example "18/25". The
                                    ' converted mark, its grade and its percentage come from the
                                    ' conversion loop.
                                    If Not IsDBNull(dtAssWise.Rows(m)("Mark")) Then
                                        xmlWriter.WriteElementString("ObtainedScore", dtAssWise.Rows(m)("Mark") & "/" & dtAssWise.Rows(m)("MaxMark"))
                                        xmlWriter.WriteElementString("ConvertedScore", dtAssWise.Rows(m)("con_Mark"))
                                        xmlWriter.WriteElementString("ObtainedGrade", dtAssWise.Rows(m)("con_Grade"))
                                        xmlWriter.WriteElementString("ObtainedPercentage", dtAssWise.Rows(m)("con_Perc"))
                                        'for division ranking of student
                                        xmlWriter.WriteElementString("DivisionSubjectRank", dtAssWise.Rows(m)("SubjectTotalRank"))
                                        ' for course module
                                        xmlWriter.WriteElementString("CourseAverage", "")
                                        xmlWriter.WriteElementString("DivisionAverage", "")
                                        ' Each of the three branches closes its own Subject
                                        ' element, so the tags stay balanced whichever branch
                                        ' runs.
                                        xmlWriter.WriteEndElement()

                                    ElseIf dtAssWise.Rows(m)("Attendance").ToString = "A" Then

                                        ' For a subject with no mark and Attendance "A", every
                                        ' score field holds the USA_ABSENT_CHARACTER parameter.
                                        xmlWriter.WriteElementString("ObtainedScore", absentChar)
                                        xmlWriter.WriteElementString("ConvertedScore", absentChar)
                                        xmlWriter.WriteElementString("ObtainedGrade", absentChar)
                                        xmlWriter.WriteElementString("ObtainedPercentage", absentChar)
                                        xmlWriter.WriteElementString("DivisionSubjectRank", absentChar)
                                        xmlWriter.WriteElementString("CourseAverage", "")
                                        xmlWriter.WriteElementString("DivisionAverage", "")
                                        xmlWriter.WriteEndElement()
                                    Else
                                        ' Rows with no mark and no "A" attendance, including
                                        ' padding rows whose Attendance is DBNull, get empty score
                                        ' fields.
                                        xmlWriter.WriteElementString("ObtainedScore", "")
                                        xmlWriter.WriteElementString("ConvertedScore", "")
                                        xmlWriter.WriteElementString("ObtainedGrade", "")
                                        xmlWriter.WriteElementString("ObtainedPercentage", "")
                                        xmlWriter.WriteElementString("DivisionSubjectRank", "")
                                        xmlWriter.WriteElementString("CourseAverage", "")
                                        xmlWriter.WriteElementString("DivisionAverage", "")
                                        xmlWriter.WriteEndElement()
                                    End If
                                Next
                                ' The totals are read from row 0. That row holds them only when it
                                ' passed the positional CourseSubjectId match above.
                                Dim conTotalStr As String = dtAssWise.Rows(0)("con_TotalMark")
                                Dim conWiseGrade As String = dtAssWise.Rows(0)("con_TotalGrade")
                                Dim conPercTotStr As String = dtAssWise.Rows(0)("con_TotalPerc")


                                ' The three totals close the Marks element, after all of its
                                ' subjects.
                                xmlWriter.WriteElementString("TotalObtained", conTotalStr)
                                xmlWriter.WriteElementString("TotalGrade", conWiseGrade)
                                xmlWriter.WriteElementString("TotalPercentage", conPercTotStr)

                            End If
                            ' Closes the Marks element opened inside the If above. This relies on
                            ' that If always being true.
                            xmlWriter.WriteEndElement()
                            ' Clears the per-trial accumulators, which are declared outside the
                            ' loops. Without this, one trial's totals would be added into the next
                            ' trial's.
                            acTotal = 0.0
                            acTotalMaxMark = 0.0
                            conMark = 0.0
                            conTotal = 0.0
                            totalMaxMark1 = 0
                        Next 'end For Trails
                        ' Closes the Student element after all of the student's trials.
                        xmlWriter.WriteEndElement()
                    End If 'end of dtMarks.Rows.Count = 0 If
                Next 'End For Students

                ' Closes the root element. Flush pushes the buffered output to the file before the
                ' writer is disposed.
                xmlWriter.WriteEndElement()
                xmlWriter.Flush()
            Finally

                ' Disposing the writer also closes the file, because CloseOutput is set. This
                ' happens before toWeb reads the file.
                If xmlWriter IsNot Nothing Then DirectCast(xmlWriter, IDisposable).Dispose()

            End Try
            ' Runs only after the file has been completely written and closed. An exception above
            ' would skip it.
            toWeb("Assessment Mark Entry Upload", xmlFilePath, "")
        End If
        '---------------------------------------------------------------------------------------------------------
        If uploadStatus > 0 Then
            ' uploadStatus was zeroed at the start, so this message and refreshUpload appear only
            ' if it became positive during this run.
            uMsgI("Uploaded successfully")
            refreshUpload()
        End If
    End Sub

End Class
