' Removes, for one chosen course or for the whole course list, the mark, rank, attendance, option,
' assessment-setting and user-power rows held under those courses in the database reached through
' conSchool. Loading or refreshing the form fills cboCourse. The delete button then runs
' getCourseId, which writes a comma-separated id list into cboCourse.Tag, and every later SQL
' statement splices that Tag into its IN clause. isValidDelete asks isExistInMarkEntries whether
' any matching row exists; only when one does and uMsgBoxDelete returns True does the click open a
' transaction and hand it to delete. delete removes child tables before their parents, and the
' click commits after the last statement or rolls back if one throws.
Imports System.Data.OleDb

''' <summary>
''' Its methods reach the database only through the conSchool connection and pass course ids to one
''' another only through cboCourse.Tag, so getCourseId has to run before isExistInMarkEntries or
''' delete read that value.
''' </summary>
Public Class frmDeleteTransaction
    ''' <summary>
    ''' Caption handed to uMsgBoxDelete in btnDelete_Click; nothing in this form changes it.
    ''' </summary>
    Private cnstFormCaption As String = "Transaction"

    ''' <summary>
    ''' Rebuilds the course list from scratch. The load handler and the refresh button both call it,
    ''' so whatever the Courses table holds at that moment becomes the choice for the next delete.
    ''' It leaves cboCourse.Tag alone, because the id list is rebuilt on each delete click instead.
    ''' </summary>
    Private Sub init()
        initForm()
        'clear controls
        cboCourse.DataSource = Nothing

        ' DataSource was set to Nothing just before, so the fill starts from an empty list rather
        ' than on top of the previous binding. The helper is given CourseID, Description, the
        ' Courses table, CourseOrder and Asc among its arguments. getCourseId later casts items to
        ' DataRowView, so the fill must leave cboCourse bound to rows for that loop to work.
        mdlCombo.ucboFillBySort("CourseID", "Description", "Courses", cboCourse, conSchool, True, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
        ' Focus goes to the course list so the user can choose right away after a load or refresh.
        cboCourse.Focus()
    End Sub

    ''' <summary>
    ''' Only sets the form's title icon through showTitleIcon; init calls it before filling the
    ''' list.
    ''' </summary>
    Private Sub initForm()
        'format control
        showTitleIcon(Me)

    End Sub

    ''' <summary>
    ''' Turns the current selection into the text used inside each IN (...) clause and stores it in
    ''' cboCourse.Tag. With the -9999 value selected, the Id values of the items from index 1 to the
    ''' end are joined with commas, and item 0 is skipped. For example, items 1 to 3 holding Ids 4,
    ''' 7 and 9 give "4,7,9". Otherwise the single SelectedValue, such as 7, is stored and later
    ''' renders as 7 in the SQL.
    ''' </summary>
    Private Sub getCourseId()
        ' Clears the previous click's list so ids from an earlier selection cannot carry over into
        ' this one.
        cboCourse.Tag = "" 'store courseid

        ' SelectedValue is compared with the Long -9999; any other value takes the single-course
        ' branch below.
        If cboCourse.SelectedValue = -9999L Then
            'Get All courses
            For I As Integer = 1 To cboCourse.Items.Count - 1
                ' The first id is assigned without a leading comma and later ones are appended
                ' with one, which keeps the list well formed inside IN (...).
                If I = 1 Then
                    Dim oDRV As DataRowView
                    oDRV = cboCourse.Items(I)
                    cboCourse.Tag = oDRV("Id").ToString
                Else
                    Dim oDRV As DataRowView
                    oDRV = cboCourse.Items(I)
                    ' Tag is typed Object, so += concatenates strings here through late binding,
                    ' growing the list one id at a time.
                    cboCourse.Tag += "," & oDRV("Id").ToString
                End If

            Next
        Else
            'select only one course
            cboCourse.Tag = cboCourse.SelectedValue
        End If

    End Sub

    ''' <summary>
    ''' Reports whether any row for the listed courses exists in a series of tables that delete also
    ''' clears. Each query selects the constant 1 from a join restricted by course id. The function
    ''' returns True at the first query that finds a row, so later queries run only when all earlier
    ''' ones came back empty. It runs before BeginTransaction in btnDelete_Click, which is why its
    ''' commands set no Transaction.
    ''' </summary>
    Private Function isExistInMarkEntries() As Boolean
        ' One command object serves every check; only CommandText really changes between them, and
        ' Connection is set again each time to the same conSchool.
        Dim cmdToExecute As OleDbCommand = New OleDbCommand
        Dim strSQL As String

        'RALLEREL - Tabulation Method defined
        strSQL = "SELECT 1 " & vbCrLf &
            "FROM USATabulationMethod" & vbCrLf &
            "WHERE (((USATabulationMethod.CourseId) in (" & cboCourse.Tag & ")))"

        ' Course-level table filtered directly on its CourseId, so no join is needed to find its
        ' rows.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        ' ExecuteScalar returns the first column of the first row, or Nothing when no row matches.
        ' Nothing compared with 1 is False under late binding, so an empty result falls through to
        ' the next query.
        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Final Overall defined
        strSQL = "SELECT 1 " & vbCrLf &
            "FROM ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        ' Student-keyed rows are reached by joining on AdmissionNo to Students and filtering on
        ' Students.CourseID, not on a course column of the table itself.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If


        'Subject Period Assessment defined
        strSQL = "Select 1" & vbCrLf &
            "    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        ' Subject-level rows are reached through USACourseSubject and USACoursePart, and the
        ' filter applies to USACoursePart.CourseId.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Assessment Trial Remarks Entry defined
        strSQL = "SELECT 1" & vbCrLf &
            "   FROM (USATrialRemarksEntry INNER JOIN Students ON USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo) INNER JOIN USATrialRemarksEntryDet ON USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Attendance Defined
        strSQL = "SELECT 1" & vbCrLf &
           "   FROM (USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId) INNER JOIN Students ON USAAttendanceDet.AdmissionNo = Students.AdmissionNo" & vbCrLf &
           "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Options Defined
        strSQL = " SELECT 1" & vbCrLf &
           "   FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo" & vbCrLf &
           "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If


        'Mark Entry RALLEREL
        strSQL = "SELECT 1" & vbCrLf &
           "   FROM (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & vbCrLf &
           "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Mark Upload
        strSQL = "SELECT 1  " & vbCrLf &
            "FROM Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId" & vbCrLf &
            "WHERE ((Divisions.CourseID In (" & cboCourse.Tag & ")))"
        ' Upload rows are tied to a course through Divisions, matching on DivisionId and filtering
        ' on Divisions.CourseID.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If




        'Promotion Defined
        strSQL = "SELECT 1 " & vbCrLf &
            "FROM USACoursePromotionSetting" & vbCrLf &
            "WHERE (((USACoursePromotionSetting.CourseId) in (" & cboCourse.Tag & ")))"

        ' Promotion settings are filtered on their own CourseId, like the tabulation check at the
        ' top.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Final & Overall setting defined
        strSQL = "SELECT 1 " & vbCrLf &
           "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
           "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        ' Final settings are reached through USACourseSubjectAssessment, one join level below
        ' course subjects.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If


        'Ongoing & Periodic setting defined
        strSQL = "Select 1" & vbCrLf &
            "  FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" & vbCrLf &
            "WHERE (((USACoursePeriodicAssessment.CourseId) in (" & cboCourse.Tag & ")))"

        ' Master and detail are inner-joined on CoursePeriodicId, so a periodic master with no
        ' detail rows does not count in this check.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Assessment Trial setting defined

        strSQL = "SELECT 1" & vbCrLf &
            "  FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If


        ' Finds a row when trial tools exist under the listed courses even where they have no
        ' criteria rows, which the previous query's extra join to USACourseSubjectToolCriteria
        ' would miss.
        strSQL = "SELECT 1" & vbCrLf &
                "  FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If


        'Final Powers defined -- current
        strSQL = "SELECT 1" & vbCrLf &
                "FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId) INNER JOIN USAUserPowerFinalTool ON (USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId) AND (USAUserPowerFinalOption.FinalOptionId = USAUserPowerFinalTool.FinalOptionId)" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Final Powers defined -- old
        strSQL = "SELECT 1 " & vbCrLf &
                "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Final Subject Remarks Table
        strSQL = "Select 1 " & vbCrLf &
                "FROM USACoursePart INNER JOIN (USAUserPowerFinal INNER JOIN USACourseSubject ON USAUserPowerFinal.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        ' This join drops USAUserPowerFinalTool, so it finds USAUserPowerFinal rows that the two
        ' narrower queries before it would miss.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        ' Looks for USACourseSubjectTrial rows with or without trial tools, wider than the earlier
        ' trial checks that also needed USACourseSubjectTrialTool.
        strSQL = " SELECT 1" & vbCrLf &
                " FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Assessment setting (Final Assessment)
        strSQL = "SELECT 1" & vbCrLf &
                " FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
                "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Step 12 Powers -- Subject Combined -- RALLEREL
        strSQL = "SELECT 1" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        ' USAUserPower rows are found through the course subject they reference.
        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'User power for subsubject
        strSQL = "SELECT 1" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Course Subject
        strSQL = "SELECT 1" & vbCrLf &
            "FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        ' Any subject under the listed courses counts as data to delete here, even with no marks
        ' or settings attached.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        End If

        'Course part
        strSQL = "SELECT 1" & vbCrLf &
            "FROM USACoursePart" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        ' Last check: USACoursePart alone. Reaching this line means every query above found
        ' nothing, so this result decides the return value. A course with no parts returns False
        ' and the delete is refused.
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool

        If cmdToExecute.ExecuteScalar = 1 Then
            Return True
        Else
            Return False
        End If


    End Function

    ''' <summary>
    ''' Runs before confirmation and before any transaction. When isExistInMarkEntries finds no row
    ''' for the listed ids, it passes the text to uMsgE, puts focus back on cboCourse and returns
    ''' False; otherwise it returns True. It reads cboCourse.Tag through that call, so getCourseId
    ''' must have run first.
    ''' </summary>
    Private Function isValidDelete() As Boolean
        ' Default result; only the no-data branch below changes it.
        isValidDelete = True

        If isExistInMarkEntries() = False Then
            uMsgE("No data to delete.")
            cboCourse.Focus()

            isValidDelete = False
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' Deletes the rows for the ids in cboCourse.Tag through the transaction passed in, so
    ''' btnDelete_Click can roll the whole batch back if one statement throws. Rows go in dependency
    ''' order: detail tables before the master rows they hang from, because each later statement
    ''' finds its rows by joining through those masters. Deleting a master first would leave its
    ''' details unreachable by these joins. Each DELETE names one table with .* and uses the joins
    ''' only to pick that table's rows.
    ''' </summary>
    Private Sub delete(ByVal tranObj As OleDbTransaction)
        ' Reused for every statement. Connection and Transaction are set again before each
        ' ExecuteNonQuery, and ADO.NET throws when a command runs on a connection with a pending
        ' transaction but carries none.
        Dim cmdToExecute As OleDbCommand = New OleDbCommand
        Dim strSQL As String

        ' Term rank list details come first, then their USATermRankList masters. The detail rows
        ' are found through the master's RankListId and the student's AdmissionNo, so the master
        ' must still exist at this point.
        strSQL = "DELETE USATermRankListDet.*" & vbCrLf &
            "FROM (Students INNER JOIN USATermRankList ON Students.AdmissionNo = USATermRankList.AdmissionNo) INNER JOIN USATermRankListDet ON USATermRankList.RankListId = USATermRankListDet.RankListId" & vbCrLf &
              "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        ' Enlisting the command in tranObj keeps this statement inside the batch that
        ' btnDelete_Click commits or rolls back.
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATermRankList.*" & vbCrLf &
            "FROM Students INNER JOIN USATermRankList ON Students.AdmissionNo = USATermRankList.AdmissionNo" & vbCrLf &
              "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Periodic rank lists follow the same details-then-master pattern, keyed by RankListId and
        ' student.
        strSQL = "DELETE USAPeriodicRankListDet.*" & vbCrLf &
            "FROM Students INNER JOIN (USAPeriodicRankList INNER JOIN USAPeriodicRankListDet ON USAPeriodicRankList.RankListId = USAPeriodicRankListDet.RankListId) ON Students.AdmissionNo = USAPeriodicRankList.AdmissionNo" & vbCrLf &
              "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAPeriodicRankList.*" & vbCrLf &
            "FROM Students INNER JOIN USAPeriodicRankList ON Students.AdmissionNo = USAPeriodicRankList.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Trial rank lists, again with details before masters.
        strSQL = "DELETE USATrialRankListDet.*" & vbCrLf &
            "FROM Students INNER JOIN (USATrialRankList INNER JOIN USATrialRankListDet ON USATrialRankList.RankListId = USATrialRankListDet.RankListId) ON Students.AdmissionNo = USATrialRankList.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATrialRankList.*" & vbCrLf &
            "FROM Students INNER JOIN USATrialRankList ON Students.AdmissionNo = USATrialRankList.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Three-level chain under USACourseFinalOverAll: assessment rows are reached through
        ' USACourseFinalTerm, and term rows through the overall row. The order assessment, term,
        ' overall lets each step still find its rows.
        strSQL = "DELETE USACourseFinalAssessment.*" & vbCrLf &
            "FROM ((USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN USACourseFinalAssessment ON USACourseFinalTerm.FinalTermId = USACourseFinalAssessment.FinalTermId) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USACourseFinalTerm.*" & vbCrLf &
            "FROM (USACourseFinalOverAll INNER JOIN USACourseFinalTerm ON USACourseFinalOverAll.FinalId = USACourseFinalTerm.FinalId) INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' The overall rows go last in this chain, matched only through Students by AdmissionNo.
        strSQL = "DELETE USACourseFinalOverAll.*" & vbCrLf &
            "FROM USACourseFinalOverAll INNER JOIN Students ON USACourseFinalOverAll.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Periodic assessment marks are found from the course side rather than through Students:
        ' detail marks, then marks, then the USAPeriodicAssessmentFinal rows, each joined upward
        ' through USACourseSubject to USACoursePart.
        strSQL = "DELETE USAPeriodicAssessmentFinalMarkDet.*" & vbCrLf &
            "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USAPeriodicAssessmentFinal INNER JOIN (USAPeriodicAssessmentFinalMark INNER JOIN USAPeriodicAssessmentFinalMarkDet ON USAPeriodicAssessmentFinalMark.PAFinalMarkId = USAPeriodicAssessmentFinalMarkDet.PAFinalMarkId) ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId) ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAPeriodicAssessmentFinalMark.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId) INNER JOIN USAPeriodicAssessmentFinalMark ON USAPeriodicAssessmentFinal.PAFinalId = USAPeriodicAssessmentFinalMark.PAFinalId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAPeriodicAssessmentFinal.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAPeriodicAssessmentFinal ON USACourseSubject.CourseSubjectId = USAPeriodicAssessmentFinal.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Remarks entry details go before USATrialRemarksEntry, whose RemarksEntryId the detail
        ' delete joins on.
        strSQL = "DELETE USATrialRemarksEntryDet.*" & vbCrLf &
            "FROM (USATrialRemarksEntry INNER JOIN Students ON USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo) INNER JOIN USATrialRemarksEntryDet ON USATrialRemarksEntry.RemarksEntryId = USATrialRemarksEntryDet.RemarksEntryId" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATrialRemarksEntry.*" & vbCrLf &
            "FROM USATrialRemarksEntry INNER JOIN Students ON USATrialRemarksEntry.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Attendance details are picked through Students, while the masters in the next statement
        ' are picked through Divisions. A master whose division belongs to a listed course is
        ' therefore removed even when none of its details matched a student here.
        strSQL = "DELETE USAAttendanceDet.*" & vbCrLf &
            "FROM (USAAttendanceMaster INNER JOIN USAAttendanceDet ON USAAttendanceMaster.AttendanceId = USAAttendanceDet.AttendanceId) INNER JOIN Students ON USAAttendanceDet.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Attendance masters are matched by division rather than by student.
        strSQL = "DELETE USAAttendanceMaster.*" & vbCrLf &
            "FROM Divisions INNER JOIN USAAttendanceMaster ON Divisions.DivisionId = USAAttendanceMaster.DivisionId" & vbCrLf &
            "WHERE (((Divisions.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Student option rows have no child table among these statements and are removed in one
        ' pass through Students.
        strSQL = "DELETE USAStudentOptions.*" & vbCrLf &
            "FROM USAStudentOptions INNER JOIN Students ON USAStudentOptions.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Sub-subject mark entry: tool details first, then trial details keyed by student, then
        ' entry-by rows and entry masters reached through USACourseSubject and USACoursePart.
        strSQL = "DELETE  USASubSubjectToolMarkEntryDet.*" & vbCrLf &
            "FROM (Students INNER JOIN USASubSubjectTrialMarkEntryDet ON Students.AdmissionNo = USASubSubjectTrialMarkEntryDet.AdmissionNo) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE  USASubSubjectTrialMarkEntryDet.*" & vbCrLf &
            "FROM Students INNER JOIN USASubSubjectTrialMarkEntryDet ON Students.AdmissionNo = USASubSubjectTrialMarkEntryDet.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' USASubSubjectTrialEntryBy is joined through USASubSubjectTrialMarkEntry, so it has to go
        ' before that table's delete in the next statement.
        strSQL = "DELETE USASubSubjectTrialEntryBy.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId) INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId" & vbCrLf &
            "WHERE (((USACoursePart.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE  USASubSubjectTrialMarkEntry.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USASubSubjectTrialMarkEntry ON USACourseSubject.CourseSubjectId = USASubSubjectTrialMarkEntry.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Mark entry chain: criteria details are reached through tool details, and tool details
        ' through trial details. Each is joined to the level above, so criteria, tool and trial
        ' details are deleted in that order.
        strSQL = "DELETE USACriteriaMarkEntryDet.*" & vbCrLf &
            "FROM (USATrialMarkEntryDet INNER JOIN (USAToolMarkEntryDet INNER JOIN USACriteriaMarkEntryDet ON USAToolMarkEntryDet.ToolEntryDetId = USACriteriaMarkEntryDet.ToolEntryDetId) ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId) INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAToolMarkEntryDet.*" & vbCrLf &
            "FROM (USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) INNER JOIN USAToolMarkEntryDet ON USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATrialMarkEntryDet.*" & vbCrLf &
            "FROM USATrialMarkEntryDet INNER JOIN Students ON USATrialMarkEntryDet.AdmissionNo = Students.AdmissionNo" & vbCrLf &
            "WHERE (((Students.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Entry-by rows are matched through Divisions, apart from the mark entry joins.
        strSQL = "DELETE USATrialEntryBy.*" & vbCrLf &
            "FROM Divisions INNER JOIN USATrialEntryBy ON Divisions.DivisionId = USATrialEntryBy.DivisionId" & vbCrLf &
            "WHERE (((Divisions.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Trial mark entry masters are matched through their CourseSubjectId. Course subjects
        ' still exist at this point, and the join depends on them.
        strSQL = "DELETE USATrialMarkEntry.*" & vbCrLf &
            "FROM USACoursePart INNER JOIN (USATrialMarkEntry INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Upload rows are matched by division, the same path the existence check uses.
        strSQL = "DELETE USAUploadMark.*" & vbCrLf &
            "FROM Divisions INNER JOIN USAUploadMark ON Divisions.DivisionId = USAUploadMark.DivisionId" & vbCrLf &
            "WHERE (((Divisions.CourseID) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Final setting details go before USACourseFinalSetting. Both are reached through
        ' USACourseSubjectAssessment, which is removed only much later.
        strSQL = "DELETE USACourseFinalSettingDet.*" & vbCrLf &
            "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USACourseFinalSetting.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN (USACourseSubjectAssessment INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Periodic settings are filtered directly on CourseId. Details are joined to their master
        ' by CoursePeriodicId, so the details go first.
        strSQL = "DELETE USACoursePeriodicAssessmentDet.*" & vbCrLf &
            "FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId" & vbCrLf &
            "WHERE (((USACoursePeriodicAssessment.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USACoursePeriodicAssessment.*" & vbCrLf &
            "FROM USACoursePeriodicAssessment" & vbCrLf &
            "WHERE (((USACoursePeriodicAssessment.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Sub-subject trial tools go before the USACourseSubSubjectTrial rows they are joined
        ' through.
        strSQL = " DELETE USACourseSubSubjectTrialTool.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId) INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USACourseSubSubjectTrial.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubSubjectTrial ON USACourseSubject.CourseSubjectId = USACourseSubSubjectTrial.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"
        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Tool criteria go first, because the next statement removes the USACourseSubjectTrialTool
        ' rows this join runs through.
        strSQL = " DELETE USACourseSubjectToolCriteria.*" & vbCrLf &
            "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN ((USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        strSQL = "DELETE USACourseSubjectTrialTool.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectTrial ON USACourseSubjectTrialTool.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' Children of USAUserPowerFinal, matched by FinalId: sub-subject, tool and option rows are
        ' cleared before the USAUserPowerFinal rows themselves.
        strSQL = "DELETE USAUserPowerFinalSubSubject.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalSubSubject ON USAUserPowerFinal.FinalId = USAUserPowerFinalSubSubject.FinalId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAUserPowerFinalTool.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalTool ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAUserPowerFinalOption.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerFinal ON USACourseSubject.CourseSubjectId = USAUserPowerFinal.CourseSubjectId) INNER JOIN USAUserPowerFinalOption ON USAUserPowerFinal.FinalId = USAUserPowerFinalOption.FinalId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) In (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()


        ' USAUserPowerFinal rows are removed after their three child tables have been cleared
        ' through these joins.
        strSQL = "DELETE USAUserPowerFinal.* FROM USACoursePart INNER JOIN (USAUserPowerFinal " & vbCrLf &
                 "INNER JOIN USACourseSubject ON USAUserPowerFinal.CourseSubjectId = USACourseSubject.CourseSubjectId) " & vbCrLf &
                 "ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
                 "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' USACourseSubjectTrial goes before USACourseSubjectAssessment, whose id the trial delete
        ' joins on. The tool and criteria rows under these trials were removed above.
        strSQL = "DELETE USACourseSubjectTrial.*" & vbCrLf &
            "FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Assessment rows go once the final settings and trials that joined through them are gone.
        strSQL = "DELETE USACourseSubjectAssessment.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Both user-power tables join straight to USACourseSubject, so they can go in either
        ' order, but both must go before course subjects.
        strSQL = "DELETE USAUserPowerSubSubject.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPowerSubSubject ON USACourseSubject.CourseSubjectId = USAUserPowerSubSubject.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USAUserPower.*" & vbCrLf &
            "FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAUserPower ON USACourseSubject.CourseSubjectId = USAUserPower.CourseSubjectId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"


        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' Course subjects go only after every subject-keyed delete above, since each of those
        ' joins through USACourseSubject.
        strSQL = "DELETE USACourseSubject.*" & vbCrLf &
            "FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        ' USACoursePart is filtered directly on CourseId and comes last among the course-part
        ' deletes, since the subject delete just above still needed it for its join.
        strSQL = "DELETE USACoursePart.* FROM USACoursePart" & vbCrLf &
            "WHERE (((USACoursePart.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool       'Set connection
        cmdToExecute.Transaction = tranObj        'Set transaction object
        cmdToExecute.ExecuteNonQuery()



        ' Course-level settings filtered directly on CourseId have no join dependency on the
        ' tables above, so their place at the end does not affect which rows are found.
        strSQL = "DELETE USACoursePromotionSetting.*" & vbCrLf &
           "FROM USACoursePromotionSetting" & vbCrLf &
           "WHERE (((USACoursePromotionSetting.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool    'Set connection
        cmdToExecute.Transaction = tranObj     'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATabulationMethod.*" & vbCrLf &
            "FROM USATabulationMethod" & vbCrLf &
            "WHERE (((USATabulationMethod.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool    'Set connection
        cmdToExecute.Transaction = tranObj     'Set transaction object
        cmdToExecute.ExecuteNonQuery()

        strSQL = "DELETE USATabulationMethod.*" & vbCrLf &
            "FROM USATabulationMethod" & vbCrLf &
            "WHERE (((USATabulationMethod.CourseId) in (" & cboCourse.Tag & ")))"

        cmdToExecute.CommandText = strSQL
        cmdToExecute.Connection = conSchool    'Set connection
        cmdToExecute.Transaction = tranObj     'Set transaction object
        cmdToExecute.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Fills the course list when the form opens and shows a wait cursor meanwhile; the cursor is
    ''' reset on both the success path and the error path.
    ''' </summary>
    Private Sub frmDeleteTransaction_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            'change form cursor
            Me.Cursor = Cursors.WaitCursor

            'load data
            init()

            'default cursor
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            'default cursor
            Me.Cursor = Cursors.Default

            ' Failures from init, such as a failed fill, are passed to errorTrap instead of
            ' escaping the Load event.
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Runs the delete in steps: build the id list, check for data, confirm, then delete inside one
    ''' transaction. isValidDelete and delete both read the cboCourse.Tag that getCourseId writes at
    ''' the start.
    ''' </summary>
    Private Sub btnDelete_Click(sender As Object, e As EventArgs) Handles btnDelete.Click
        Dim tran As OleDbTransaction
        Dim transStarted As Boolean = False

        Try
            ' Must run before isValidDelete. OrElse on the next line means uMsgBoxDelete is called
            ' only when data exists. Exiting there happens before the wait cursor is set, so that
            ' path needs no cursor reset.
            getCourseId()
            'check iff valid data
            If isValidDelete() = False OrElse uMsgBoxDelete(cnstFormCaption, "all Transaction and Settings from RALLEREL") = False Then
                Exit Sub
            End If

            'change form cursor
            Me.Cursor = Cursors.WaitCursor
            ' The transaction begins only after confirmation, so the existence checks ran without
            ' one.
            tran = conSchool.BeginTransaction
            ' Marks that tran now holds a live transaction, so the Catch block knows Rollback is
            ' possible; before this point tran is unassigned.
            transStarted = True

            'delete
            delete(tran)

            'commit
            tran.Commit()
            uMsgI("Deleted Successfully")
            ' Cleared after Commit, so if the cursor reset below throws, the Catch block skips
            ' Rollback on a transaction that is already committed.
            transStarted = False

            'default cursor
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            ' Undoes every DELETE issued so far in delete, since each ran under tran. If
            ' BeginTransaction itself failed, the flag is still False and Rollback is skipped.
            If transStarted = True Then
                tran.Rollback()
            End If

            'default cursor
            Me.Cursor = Cursors.Default

            ' The error text goes to errorTrap after the rollback and cursor reset, so the message
            ' appears once the database changes from this click have been undone.
            errorTrap(ex.Message, "")

        End Try
    End Sub


    ''' <summary>
    ''' Rebuilds the course list through init, picking up courses added or removed since the form
    ''' loaded; errors go to errorTrap.
    ''' </summary>
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            init()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Closes the form; an exception on close is routed to errorTrap like in the other handlers.
    ''' </summary>
    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
End Class
