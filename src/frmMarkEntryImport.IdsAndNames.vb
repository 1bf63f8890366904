' Looks up database ids and display names for the mark entry import form, and removes earlier
' periodic-assessment and course-final results for the selected course and term. The lookups build
' SQL from form state: course subject ids, division, optional subject, and the term, assessment
' and trial combos. Results go into form-level fields such as trialEntryId, subName and termName,
' or are returned by the "2" functions. Methods that take an OleDbTransaction pass it to each
' command or getDataTable call so reads and deletes share the caller's transaction.
' delConversionChecking must run before deleteConversion, because it sets PexistConvert,
' TexistConvert and PValues, which deleteConversion reads.
Imports System.Data.OleDb
Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Finds the trial mark entry for courseSubjectTrialId, then the entry-by row for the current
    ''' division. Both ids start at -1, and that value is kept when a lookup finds nothing.
    ''' getCourseSubjectTrialId is called before courseSubjectTrialId is placed in the query.
    ''' </summary>
    Private Sub getIds(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        Dim cmd As New OleDbCommand
        trialEntryId = -1
        trialEntryById = -1
        getCourseSubjectTrialId(tranObj)
        sSql = "Select USATrialMarkEntry.TrialEntryId FROM USATrialMarkEntry WHERE USATrialMarkEntry.CourseSubjectTrialId=" & courseSubjectTrialId
        ' With no transaction the command runs on conSchool alone. Otherwise the transaction must
        ' be passed, so the read can see uncommitted changes made earlier in that transaction.
        If tranObj Is Nothing Then
            cmd = New OleDbCommand(sSql, conSchool)
        Else
            cmd = New OleDbCommand(sSql, conSchool, tranObj)
        End If
        ' ExecuteScalar returns Nothing when the query yields no row. It is run once to test for
        ' that case and again to read the value.
        If cmd.ExecuteScalar IsNot Nothing Then
            trialEntryId = cmd.ExecuteScalar
            ' The entry-by lookup runs only when a trial entry was found. It filters by divisionId
            ' and adds a subject filter only when optSubId is positive, so optSubId 0 matches any
            ' subject in that entry and division.
            sSql = "Select USATrialEntryBy.TrialEntryById FROM USATrialEntryBy WHERE USATrialEntryBy.TrialEntryId=" & trialEntryId & " And USATrialEntryBy.DivisionId=" & divisionId
            If optSubId > 0 Then
                sSql = sSql & " And USATrialEntryBy.SubjectId =" & optSubId
            End If
            If tranObj Is Nothing Then
                cmd = New OleDbCommand(sSql, conSchool)
            Else
                cmd = New OleDbCommand(sSql, conSchool, tranObj)
            End If
            If cmd.ExecuteScalar IsNot Nothing Then
                trialEntryById = cmd.ExecuteScalar
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same two-step pattern as getIds for sub-subjects, with no optional-subject
    ''' filter. Both ids stay -1 when nothing matches, and getCourseSubSubjectTrialId runs before
    ''' courseSubSubjectTrialId is used.
    ''' </summary>
    Private Sub getSubSubjectIds(ByVal transObj As OleDbTransaction)
        Dim sSql As String
        Dim cmd As New OleDbCommand
        SubSubjectTrialEntryId = -1
        SubSubjectTrialEntryById = -1
        getCourseSubSubjectTrialId(transObj)
        sSql = "SELECT USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId
                    FROM USASubSubjectTrialMarkEntry
                    WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & "))"

        If transObj Is Nothing Then
            cmd = New OleDbCommand(sSql, conSchool)
        Else
            cmd = New OleDbCommand(sSql, conSchool, transObj)
        End If
        If cmd.ExecuteScalar IsNot Nothing Then
            SubSubjectTrialEntryId = cmd.ExecuteScalar
            sSql = "SELECT USASubSubjectTrialEntryBy.SubSubjectTrialEntryById
                        FROM USASubSubjectTrialEntryBy
                        WHERE (((USASubSubjectTrialEntryBy.SubSubjectTrialEntryId)=" & SubSubjectTrialEntryId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & divisionId & "))"
            If transObj Is Nothing Then
                cmd = New OleDbCommand(sSql, conSchool)
            Else
                cmd = New OleDbCommand(sSql, conSchool, transObj)
            End If
            If cmd.ExecuteScalar IsNot Nothing Then
                SubSubjectTrialEntryById = cmd.ExecuteScalar
            End If
        End If
    End Sub
    ''' <summary>
    ''' Returns the distinct optional SubjectIds chosen by students for courseSubid and also keeps
    ''' them in dtOpt. An empty table means no student options are recorded for that course subject.
    ''' </summary>
    Private Function chkOptSub(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT distinct USAStudentOptions.SubjectId
                  FROM USAStudentOptions
                  WHERE (((USAStudentOptions.CourseSubjectId)=" & courseSubid & "))"
        dtOpt = getDataTable(sSql, conSchool, tranObj)
        Return dtOpt
    End Function
    ''' <summary>
    ''' Resolves the subject name for courseSubid under the selected assessment, term and trial. The
    ''' combo SelectedValues are concatenated into the SQL, so each combo needs a selected numeric
    ''' value. When no row matches, subName keeps its previous value.
    ''' </summary>
    Private Sub getSubName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "Select USASubjectMaster.SubjectName FROM USASubjectMaster INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
        Where USACourseSubjectAssessment.AssessmentId =" & cboAssessment.SelectedValue & " And USACourseSubjectTrial.TermId =" & cboTerm.SelectedValue & " And USACourseSubjectTrial.TrialId =" & cboTrial.SelectedValue & " AND USACourseSubjectAssessment.CourseSubjectId = " & courseSubid
        ' dt is a form-level table that every lookup in this file overwrites, so it holds only the
        ' most recent result.
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            subName = dt.Rows(0)("SubjectName")
        End If
    End Sub
    ''' <summary>
    ''' Reads the name of SubSubjectId straight from the subject master. subSubjectName is left
    ''' unchanged when the id has no row.
    ''' </summary>
    Private Sub getSubSubjectName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & SubSubjectId
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            subSubjectName = dt.Rows(0)("SubjectName")
        End If
    End Sub
    ''' <summary>
    ''' Same lookup as getSubSubjectName, keyed by optSubId and stored in optsubname.
    ''' </summary>
    Private Sub getOptSubName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & optSubId
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            optsubname = dt.Rows(0)("SubjectName")
        End If
    End Sub
    ''' <summary>
    ''' Stores the name of the term selected in cboTerm. termName is left unchanged when no row
    ''' matches.
    ''' </summary>
    Private Sub getTermName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT USATermMaster.TermName
        FROM USATermMaster
        WHERE (((USATermMaster.TermId)= " & cboTerm.SelectedValue & "))"
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            termName = dt.Rows(0)("TermName")
        End If
    End Sub
    ''' <summary>
    ''' Takes the trial name for cboTrial from USATrialMaster and stores it in assessmentName.
    ''' </summary>
    Private Sub getAssessmentName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT USATrialMaster.TrialName
        FROM USATrialMaster
        WHERE (((USATrialMaster.TrialId)= " & cboTrial.SelectedValue & "))"
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            assessmentName = dt.Rows(0)("TrialName")
        End If
    End Sub
    ''' <summary>
    ''' Stores the Divisions.Description for divisionId in divName.
    ''' </summary>
    Private Sub getDivName(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        sSql = "SELECT Divisions.Description
                                FROM Divisions
                               WHERE (((Divisions.DivisionID)=" & divisionId & "))"
        dt = getDataTable(sSql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            divName = dt.Rows(0)("Description")
        End If
    End Sub
    ''' <summary>
    ''' Returns a user's Name from conReg, not conSchool. With no declared return type it returns
    ''' Nothing when no user matches.
    ''' </summary>
    Private Function getUser2(id As Integer)
        Dim s As String
        ' The " 1=1" seed lets each condition be appended with a leading AND.
        Dim sSQL As String = " 1=1"
        sSQL = sSQL & " AND ((Users.UserId)= " & id & " )"
        s = "SELECT Users.UserID, Users.Name, Users.UPassword FROM Users
                  WHERE " & sSQL
        dt = getDataTable(s, conReg)
        If dt.Rows.Count > 0 Then
            ' Exit For stops after the first row, so the first matching user's name is returned.
            For i As Integer = 0 To dt.Rows.Count - 1
                getUser2 = dt.Rows(i)("Name")
                Exit For
            Next
        End If
    End Function
    ''' <summary>
    ''' Takes a CourseSubjectId, not a SubjectId, and joins through USACourseSubject to reach the
    ''' name. getOptSubName2 and getSubSubjectName2 instead take a SubjectId directly. These "2"
    ''' functions run without a transaction and return Nothing when nothing matches.
    ''' </summary>
    Private Function getSubName2(id As Integer)

        Dim s As String
        s = "SELECT USASubjectMaster.SubjectName
FROM USASubjectMaster INNER JOIN USACourseSubject ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId
WHERE (((USACourseSubject.CourseSubjectId)= " & id & "))"
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getSubName2 = dt.Rows(0)("SubjectName")
        End If
    End Function
    Private Function getOptSubName2(id As Integer)
        Dim s As String
        s = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & id
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getOptSubName2 = dt.Rows(0)("SubjectName")
        End If
    End Function
    Private Function getSubSubjectName2(id As Integer)
        Dim s As String
        s = "SELECT USASubjectMaster.SubjectName 
FROM USASubjectMaster Where USASubjectMaster.SubjectId = " & id
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getSubSubjectName2 = dt.Rows(0)("SubjectName")
        End If
    End Function
    ''' <summary>
    ''' Returns the term name for the given id rather than storing it in termName.
    ''' </summary>
    Private Function getTermName2(id As Integer)
        Dim s As String
        s = "SELECT USATermMaster.TermName
        FROM USATermMaster
        WHERE (((USATermMaster.TermId)= " & id & "))"
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getTermName2 = dt.Rows(0)("TermName")
        End If
    End Function
    ''' <summary>
    ''' Returns the name of the given TrialId from USATrialMaster.
    ''' </summary>
    Private Function getAssessmentName2(id As Integer)
        Dim s As String
        s = "SELECT USATrialMaster.TrialName
        FROM USATrialMaster
        WHERE (((USATrialMaster.TrialId)= " & id & "))"
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getAssessmentName2 = dt.Rows(0)("TrialName")
        End If
    End Function
    ''' <summary>
    ''' Returns the division description for the given id.
    ''' </summary>
    Private Function getDivName2(id As Integer)
        Dim s As String
        s = "SELECT Divisions.Description
                                FROM Divisions
                               WHERE (((Divisions.DivisionID)=" & id & "))"
        dt = getDataTable(s, conSchool)
        If dt.Rows.Count > 0 Then
            getDivName2 = dt.Rows(0)("Description")
        End If
    End Function
    ''' <summary>
    ''' Deletes converted results only when cboPart.Tag equals gcnstPart1Id. Each table family is
    ''' deleted child first: detail, then mark, then final; or assessment, then term, then overall.
    ''' </summary>
    Private Sub deleteConversion(ByVal tranObj As OleDbTransaction)
        Dim sSql As String
        Dim cmd As New OleDbCommand
        If cboPart.Tag = gcnstPart1Id Then
            Dim dtDet As New DataTable
            Dim dtMark As New DataTable
            Dim dtFin As New DataTable

            Dim dtTDet As New DataTable
            Dim dtTTerm As New DataTable
            Dim dtTFin As New DataTable
            Dim dtT As New DataTable
            Dim drT() As DataRow
            ' PValues must already hold the comma list built by delConversionChecking.
            ' PexistConvert is set True only when that list is non-empty.
            If PexistConvert = True Then
                dtDet = New DataTable
                dtMark = New DataTable
                dtFin = New DataTable
                sSql = "Select USAPeriodicAssessmentFinal.PAFinalId, USAPeriodicAssessmentFinalMark.PAFinalMarkId, USAPeriodicAssessmentFinalMarkDet.PAFinalMarkDetId " _
                & "FROM ((((USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId) " _
                & "INNER JOIN USAPeriodicAssessmentFinalMark On USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) " _
                & "INNER JOIN USAPeriodicAssessmentFinalMarkDet On USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) " _
                & "INNER JOIN USACourseSubjectAssessment On USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) " _
                          & "INNER JOIN USACourseSubjectTrial On (USACourseSubjectTrial.TermId = USAPeriodicAssessmentFinal.TermId) And (USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) WHERE (((USACoursePart.CourseId)=" & courseid & ") And ((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") And ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")))"
                dt = getDataTable(sSql, conSchool, tranObj)
                ' ToTable(True, column) keeps distinct values, because the joins repeat ids. For
                ' example, one final with 2 marks of 3 details each returns 6 rows, giving 1
                ' PAFinalId, 2 PAFinalMarkIds and 6 PAFinalMarkDetIds, so each row is deleted
                ' once.
                dtDet = dt.DefaultView.ToTable(True, "PAFinalMarkDetId")
                dtMark = dt.DefaultView.ToTable(True, "PAFinalMarkId")
                dtFin = dt.DefaultView.ToTable(True, "PAFinalId")
                For i As Integer = 0 To dtDet.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkDetId=" & dtDet.Rows(i)("PAFinalMarkDetId"), conSchool, tranObj)
                Next
                For i As Integer = 0 To dtMark.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinalMark", "PAFinalMarkId=" & dtMark.Rows(i)("PAFinalMarkId"), conSchool, tranObj)
                Next
                For i As Integer = 0 To dtFin.Rows.Count - 1
                    deleteRecords("USAPeriodicAssessmentFinal", "PAFinalId=" & dtFin.Rows(i)("PAFinalId"), conSchool, tranObj)
                Next
            End If
            If TexistConvert = True Then
                dtTDet = New DataTable
                dtTTerm = New DataTable
                dtTFin = New DataTable
                ' The query loads final rows for every term of the course, not only the selected
                ' one. That full result is needed later to see whether an overall final still has
                ' other terms.
                sSql = "Select USACourseFinalOverAll.FinalId, USACourseFinalTerm.FinalTermId, USACourseFinalAssessment.FinalAssessmentId,USACourseFinalTerm.TermId " _
                       & "From USACoursePart INNER Join (USACourseSubject INNER Join ((USACourseFinalOverAll INNER Join USACourseFinalTerm On USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) " _
                       & "INNER Join USACourseFinalAssessment On USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) On USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId " _
                       & "Where (((USACoursePart.CourseId) =" & courseid & ")) "
                dt = getDataTable(sSql, conSchool, tranObj)
                ' Filters in memory to the selected term. When no row matches, the three tables
                ' stay as the empty tables created above, and the delete loops do nothing.
                drT = dt.Select("TermId=" & cboTerm.SelectedValue)
                If drT.Count > 0 Then
                    dtT = drT.CopyToDataTable
                    dtTDet = dtT.DefaultView.ToTable(True, "FinalAssessmentId")
                    dtTTerm = dtT.DefaultView.ToTable(True, "FinalTermId")
                    dtTFin = dtT.DefaultView.ToTable(True, "FinalId")
                End If
                For i As Integer = 0 To dtTDet.Rows.Count - 1
                    deleteRecords("USACourseFinalAssessment", "FinalAssessmentId=" & dtTDet.Rows(i)("FinalAssessmentId"), conSchool, tranObj)
                Next
                For i As Integer = 0 To dtTTerm.Rows.Count - 1
                    deleteRecords("USACourseFinalTerm", "FinalTermId=" & dtTTerm.Rows(i)("FinalTermId"), conSchool, tranObj)
                Next


                For i As Integer = 0 To dtTFin.Rows.Count - 1
                    ' An overall final is deleted only when no row for a different term points to
                    ' it. For example, FinalId 7 with terms 1 and 2 survives removing term 1,
                    ' because its term 2 row remains.
                    drT = dt.Select("FinalId=" & dtTFin.Rows(i)("FinalId") & " And TermId <>" & cboTerm.SelectedValue)
                    If drT.Count = 0 Then
                        deleteRecords("USACourseFinalOverAll", "FinalId=" & dtTFin.Rows(i)("FinalId"), conSchool, tranObj)
                    End If
                Next
            End If
        End If
    End Sub
    ''' <summary>
    ''' Sets PexistConvert, TexistConvert and PValues for deleteConversion. Every path returns True,
    ''' so the flags are the only report of what exists. For parts other than part 1, both flags
    ''' stay False.
    ''' </summary>
    Private Function delConversionChecking(ByVal tranObj As OleDbTransaction) As Boolean
        Dim sSql As String
        Dim cmd As New OleDbCommand
        PexistConvert = False
        TexistConvert = False
        If cboPart.Tag = gcnstPart1Id Then
            ' This local dt shadows the form-level dt, so these checks leave that field untouched.
            Dim dt As New DataTable
            PValues = String.Empty
            Dim TValues As String = String.Empty
            sSql = "SELECT USACoursePeriodicAssessment.PeriodicAssessmentId From USACoursePeriodicAssessment INNER Join USACoursePeriodicAssessmentDet On USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                            Where (((USACoursePeriodicAssessment.CourseId) =" & courseid & ") And ((USACoursePeriodicAssessment.AssessmentId) = " & cboAssessment.SelectedValue & ")) "
            dt = getDataTable(sSql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    ' Builds the IN list. For example, ids 3 and 5 give "3,5,", which TrimEnd
                    ' turns into "3,5".
                    PValues = PValues & dt.Rows(i)("PeriodicAssessmentId") & ","
                Next
                PValues = PValues.TrimEnd(",")
                ' SELECT DISTINCT 1 returns 1 when any periodic final exists for the course, term
                ' and listed assessments. ExecuteScalar returns Nothing when none exists.
                sSql = "Select DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN USAPeriodicAssessmentFinal On USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) On USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                 WHERE (((USAPeriodicAssessmentFinal.TermId)=" & cboTerm.SelectedValue & ") AND ((USAPeriodicAssessmentFinal.PeriodicAssessmentId) In (" & PValues & ")) And ((USACoursePart.CourseId)=" & courseid & ")) "
                ' The command is always built with tranObj here, unlike the Nothing check in
                ' getIds.
                Dim cmd1 As New OleDbCommand(sSql, conSchool, tranObj)
                If cmd1.ExecuteScalar IsNot Nothing Then
                    PexistConvert = True
                End If
            End If
            ' Course finals are checked only when a final setting exists for the selected
            ' assessment, trial and term. A course final row for that term then sets
            ' TexistConvert.
            sSql = "Select USACourseFinalSetting.FinalSettingId FROM USACourseSubjectAssessment INNER JOIN (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId
                            Where (((USACourseSubjectAssessment.AssessmentId) =" & cboAssessment.SelectedValue & ") And ((USACourseFinalSettingDet.TrialId) =" & cboTrial.SelectedValue & ") And ((USACourseFinalSetting.TermId) =" & cboTerm.SelectedValue & ")) "
            dt = getDataTable(sSql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                sSql = "SELECT DISTINCT 1 FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) ON USACourseSubject.CourseSubjectId = USACourseFinalOverAll.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                        WHERE (((USACourseFinalTerm.TermId)=" & cboTerm.SelectedValue & ") AND ((USACoursePart.CourseId)=" & courseid & ")) "
                Dim cmd1 As New OleDbCommand(sSql, conSchool, tranObj)
                If cmd1.ExecuteScalar IsNot Nothing Then
                    TexistConvert = True
                End If
            End If
            If PexistConvert = True Or TexistConvert = True Then
                delConversionChecking = True
            Else
                delConversionChecking = True
            End If
        Else
            delConversionChecking = True
        End If
    End Function
End Class
