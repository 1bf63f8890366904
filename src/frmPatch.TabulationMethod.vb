' Patches the database once with a tabulation-method setup, running only when the
' USATabulationMethod table does not yet exist. On that run it creates the table and links it to
' Courses, seeds three assessment masters and seven trial masters, then rebuilds the subject and
' assessment configuration of two courses. Each course is rebuilt only if
' isPatchExistTrialMarkEntry returns False for it. A rebuild deletes dependent rows child-first,
' then calls setCourseSubject before setCourseSubjectAssessmentType, because the second looks up
' the subject rows the first inserted. Both course rebuilds share one transaction that is
' committed once at the end and rolled back on any exception.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports VB = Microsoft.VisualBasic
Imports System.Data.OleDb
Imports ACCCourseSetup
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates and seeds the table, then rebuilds courses gcnstCourseNine and gcnstCourseTen inside
    ''' sqlTran. Table creation and the master inserts happen before BeginTransaction and are not
    ''' passed sqlTran, so a later rollback leaves them in place; because the whole body is guarded
    ''' by the table-exists check, a following run skips the method entirely.
    ''' </summary>
    Private Sub tableUSATabulationMethod(ByVal con As OleDbConnection)
        Dim sqlTran As OleDbTransaction
        ' Set True only between BeginTransaction and Commit, so the Catch block knows whether
        ' sqlTran holds a live transaction to roll back.
        Dim tranAct As Boolean = False
        Try
            ' This guard is the only run-once control: every step below, including both course
            ' rebuilds, is skipped whenever the table is already present.
            If isTableExists("USATabulationMethod", con) = False Then
                ' Access/Jet DDL: "long" and "text(4)" are Jet column types, and TabulationYear
                ' holds at most four characters.
                strQry = " CREATE TABLE USATabulationMethod (" & _
                         "  MethodId long not null PRIMARY KEY ," & _
                         "  CourseId long not null , TabulationYear text(4) not null" & _
                         " ) "
                ' The relation to Courses.CourseId is added only when createNewTable reports
                ' success; the seeding below runs either way.
                If createNewTable(strQry, con) Then
                    setRelation("USATabulationMethod", "Courses", "CourseId", "CourseId", con, "")
                End If
                ' ht is shared form state that is replaced for each record, so no key from one
                ' insert carries into the next.
                ht = New Hashtable
                ht.Add("AssessmentId", 7)
                ht.Add("AssessmentName", strSQL("Pen Paper Test"))
                ht.Add("AssessmentShort", strSQL("PPT"))
                ht.Add("AssessmentType", strSQL("I"))
                ' These master inserts go through concurrentyear with Nothing as the transaction,
                ' not through con and sqlTran, so they are outside the transaction begun below.
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("AssessmentId", 8)
                ht.Add("AssessmentName", strSQL("Multiple Assessment"))
                ht.Add("AssessmentShort", strSQL("MA"))
                ht.Add("AssessmentType", strSQL("I"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("AssessmentId", 9)
                ht.Add("AssessmentName", strSQL("Portfolio"))
                ht.Add("AssessmentShort", strSQL("PF"))
                ht.Add("AssessmentType", strSQL("I"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)

                ' Seven trial ids, 501 to 507, are attached to the assessment ids just seeded:
                ' 501–503 to 7, 504–506 to 8, and 507 to 9.
                addUSATrialMaster(501, "PPT1", 7, con)
                addUSATrialMaster(502, "PPT2", 7, con)
                addUSATrialMaster(503, "PPT3", 7, con)
                addUSATrialMaster(504, "MA1", 8, con)
                addUSATrialMaster(505, "MA2", 8, con)
                addUSATrialMaster(506, "MA3", 8, con)
                addUSATrialMaster(507, "PF1", 9, con)

                ' Both course ids are resolved before the transaction starts, and both are then
                ' used in filters on USACoursePart.CourseId and
                ' USACoursePeriodicAssessment.CourseId.
                Dim CourseIX As Long = getCourseId(con, gcnstCourseNine)
                Dim CourseX As Long = getCourseId(con, gcnstCourseTen)
                ' The transaction starts only now, so every delete and insert for both courses
                ' commits or rolls back as one unit.
                sqlTran = con.BeginTransaction
                tranAct = True
                ' The course is rebuilt only when this check returns False; when it returns True
                ' the course's existing configuration is left untouched and no USATabulationMethod
                ' row is added for it.
                If isPatchExistTrialMarkEntry(CourseIX, con, sqlTran) = False Then
                    ' Deletes run child-first along the chain Part → Subject → SubjectAssessment →
                    ' FinalSetting → FinalSettingDet. Detail rows are removed before their parents
                    ' so no orphan is left for the next delete to miss. The Access-style "DELETE
                    ' table.* FROM joins" removes only rows of the named table, reached through
                    ' the joins filtered to this course.
                    strQry = " DELETE USACourseFinalSettingDet.*
                               FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN 
                              (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = 
                              USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                              USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                              USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = 
                              USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    ' The command must carry sqlTran: OleDb rejects a command on a connection with
                    ' a pending transaction if the command's Transaction is not set. cmd15 is
                    ' declared inside this If block, which is why the next block can declare it
                    ' again.
                    Dim cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' With their detail rows gone, the final-setting rows for this course's
                    ' subject assessments can now be removed.
                    strQry = " DELETE USACourseFinalSetting.*
                               FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment 
                               INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                               USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                               USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = 
                               USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' Periodic assessments hang directly off CourseId rather than off course
                    ' parts, so this pair of deletes uses a simpler join, detail rows first.
                    strQry = "DELETE USACoursePeriodicAssessmentDet.*
                              FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON 
                              USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                              WHERE (((USACoursePeriodicAssessment.CourseId)=" & CourseIX & "));"

                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' The multi-line string literal puts a line break before the course id, which
                    ' the SQL parser treats as whitespace.
                    strQry = "DELETE * FROM USACoursePeriodicAssessment WHERE (((USACoursePeriodicAssessment.CourseId)=
" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' The trial branch is cleared deepest first: tool criteria, then trial tools,
                    ' then trials. After that the subject assessments those trials hang from can
                    ' be deleted.
                    strQry = "DELETE USACourseSubjectToolCriteria.*
                              FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN 
                              (USACourseSubjectTrial INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON
                              USACourseSubjectTrialTool.CourseSubjectTrialToolId = 
                              USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = 
                              USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId =
                              USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                              USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                              WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectTrialTool.*
                              FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = 
                              USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId
                              = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON 
                              USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                              INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = 
                              USACourseSubjectTrialTool.CourseSubjectTrialId WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectTrial.*
                              FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment 
                              INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                              USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                              USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                              WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' Subject assessments are deleted only after both the final-setting and the
                    ' trial branches that reference them are empty.
                    strQry = "DELETE USACourseSubjectAssessment.* " & _
                                " FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                                " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
                                " USACourseSubjectAssessment.CourseSubjectId WHERE (((USACoursePart.CourseId)=" & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' USACoursePart rows are not deleted. setCourseSubject looks them up again by
                    ' part constant and attaches the new subject rows to them.
                    strQry = "DELETE USACourseSubject.* " & _
                                " FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                                " USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)= " & CourseIX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' Order matters: setCourseSubjectAssessmentType resolves subject ids by part
                    ' and subject constant, so the subject rows must already exist inside this
                    ' transaction.
                    setCourseSubject(con, CourseIX, sqlTran)
                    setCourseSubjectAssessmentType(con, CourseIX, sqlTran)
                    setCourseSubjectAssessment(con, CourseIX, sqlTran)

                    ht = New Hashtable
                    ' The new MethodId comes from getNewId, which is given sqlTran along with the
                    ' connection; one USATabulationMethod row is written per course that was
                    ' rebuilt.
                    Dim newId As Long = getNewId("MethodId", "USATabulationMethod", con, sqlTran)
                    ht.Add("MethodId", strCSV(newId))
                    ht.Add("CourseId", strCSV(CourseIX))
                    ' TabulationYear is stored from gls2019AcademicYr through strSQL, and the
                    ' column holds four characters.
                    ht.Add("TabulationYear", strSQL(gls2019AcademicYr))
                    saveRecords("USATabulationMethod", ht, "", con, sqlTran)

                End If
                ' Repeats the exact delete-and-rebuild sequence for CourseX within the same
                ' sqlTran. If both checks return True, the transaction is opened and committed
                ' with no statements in it.
                If isPatchExistTrialMarkEntry(CourseX, con, sqlTran) = False Then
                    strQry = " DELETE USACourseFinalSettingDet.*
                               FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN 
                              (USACourseFinalSetting INNER JOIN USACourseFinalSettingDet ON USACourseFinalSetting.FinalSettingId = 
                              USACourseFinalSettingDet.FinalSettingId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                              USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                              USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = 
                              USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    ' A new cmd15 is legal here because the earlier one was scoped to the CourseIX
                    ' If block.
                    Dim cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = " DELETE USACourseFinalSetting.*
                               FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment 
                               INNER JOIN USACourseFinalSetting ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                               USACourseFinalSetting.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                               USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = 
                               USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACoursePeriodicAssessmentDet.*
                              FROM USACoursePeriodicAssessment INNER JOIN USACoursePeriodicAssessmentDet ON 
                              USACoursePeriodicAssessment.CoursePeriodicId = USACoursePeriodicAssessmentDet.CoursePeriodicId
                              WHERE (((USACoursePeriodicAssessment.CourseId)=" & CourseX & "));"

                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE * FROM USACoursePeriodicAssessment WHERE (((USACoursePeriodicAssessment.CourseId)=
                             " & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectToolCriteria.*
                              FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN 
                              (USACourseSubjectTrial INNER JOIN (USACourseSubjectTrialTool INNER JOIN USACourseSubjectToolCriteria ON
                              USACourseSubjectTrialTool.CourseSubjectTrialToolId = 
                              USACourseSubjectToolCriteria.CourseSubjectTrialToolId) ON USACourseSubjectTrial.CourseSubjectTrialId = 
                              USACourseSubjectTrialTool.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId =
                              USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                              USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                              WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectTrialTool.*
                              FROM (((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = 
                              USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId
                              = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN USACourseSubjectTrial ON 
                              USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) 
                              INNER JOIN USACourseSubjectTrialTool ON USACourseSubjectTrial.CourseSubjectTrialId = 
                              USACourseSubjectTrialTool.CourseSubjectTrialId WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectTrial.*
                              FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment 
                              INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId = 
                             USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = 
                             USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                             WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubjectAssessment.* " & _
                                " FROM (USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                                " USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = " & _
                                " USACourseSubjectAssessment.CourseSubjectId WHERE (((USACoursePart.CourseId)=" & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    strQry = "DELETE USACourseSubject.* " & _
                                " FROM USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = " & _
                                " USACourseSubject.CoursePartId WHERE (((USACoursePart.CourseId)= " & CourseX & "));"
                    cmd15 = New OleDbCommand(strQry, con, sqlTran)
                    cmd15.ExecuteNonQuery()

                    ' Same order as for CourseIX: subjects first, then the assessments that look
                    ' them up.
                    setCourseSubject(con, CourseX, sqlTran)
                    setCourseSubjectAssessmentType(con, CourseX, sqlTran)
                    setCourseSubjectAssessment(con, CourseX, sqlTran)

                    ht = New Hashtable
                    Dim newId As Long = getNewId("MethodId", "USATabulationMethod", con, sqlTran)
                    ht.Add("MethodId", strCSV(newId))
                    ht.Add("CourseId", strCSV(CourseX))
                    ht.Add("TabulationYear", strSQL(gls2019AcademicYr))
                    saveRecords("USATabulationMethod", ht, "", con, sqlTran)

                End If
                ' One commit covers both courses, so a failure while rebuilding CourseX also
                ' undoes the completed CourseIX rebuild.
                sqlTran.Commit()
                tranAct = False
            End If
        Catch ex As Exception
            ' tranAct is False when the failure came before BeginTransaction, for example during
            ' table creation or the master inserts. In that case sqlTran was never assigned. The
            ' error is then written to the message box, so the run ends with its problems message.
            If tranAct = True Then
                ' Rolls back both course rebuilds together, since they share this single
                ' transaction.
                sqlTran.Rollback()
            End If
            setErrorOut(ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Inserts up to eight subject rows for the course across three parts. Ids are taken once from
    ''' getNewUnreservedId and then incremented locally, so they are consecutive. Example: with a
    ''' starting id of 40 and all parts present, English gets 40, Language2 41, Mathematics 42,
    ''' Science 43, SocialScience 44, ArtEducation 45, HealthAndPhysicalEducation 46 and Discipline
    ''' 47, and the fifth argument runs 1 to 8 in the same order.
    ''' </summary>
    Private Sub setCourseSubject(ByVal con As OleDbConnection, ByVal CourseId As Long, Optional ByVal sqlTran As Object = Nothing)
        Dim intPart As Long = getCoursePartId(con, CourseId, gcnstPart1Id, sqlTran)
        ' The starting id is fetched before the part check and is used unincremented only by the
        ' first Part 1 subject. If Part 1 is missing, the first Part 2 subject increments first,
        ' so it gets start+1 and the start id stays unused.
        Dim intSubject As Long = getNewUnreservedId("CourseSubjectId", "USACourseSubject", con, sqlTran)
        ' getCoursePartId returning -1 is treated as "part not found", and all subjects of that
        ' part are skipped.
        If intPart <> -1 Then
            addUSACourseSubject(con, intSubject, intPart, gcnstEnglishId, 1, "Y", sqlTran)
            intSubject += 1 '2
            addUSACourseSubject(con, intSubject, intPart, gcnstLanguage2Id, 2, "Y", sqlTran)
            intSubject += 1 '3
            addUSACourseSubject(con, intSubject, intPart, gcnstMathematicsId, 3, "Y", sqlTran)
            intSubject += 1 '4
            addUSACourseSubject(con, intSubject, intPart, gcnstScienceId, 4, "Y", sqlTran)
            intSubject += 1 '5
            addUSACourseSubject(con, intSubject, intPart, gcnstSocialScienceId, 5, "Y", sqlTran)
        End If
        ' The same intSubject keeps counting across parts, so ids stay unique even when a part is
        ' skipped; only the gaps change.
        intPart = getCoursePartId(con, CourseId, gcnstPart2Id, sqlTran)
        If intPart <> -1 Then
            intSubject += 1 '6
            addUSACourseSubject(con, intSubject, intPart, gcnstArtEducationId, 6, "Y", sqlTran)
            intSubject += 1 '7
            addUSACourseSubject(con, intSubject, intPart, gcnstHealthAndPhysicalEducationId, 7, "Y", sqlTran)
        End If
        intPart = getCoursePartId(con, CourseId, gcnstPart3Id, sqlTran)
        If intPart <> -1 Then
            intSubject += 1 '8
            addUSACourseSubject(con, intSubject, intPart, gcnstDisciplineId, 8, "Y", sqlTran)
        End If
    End Sub
    ''' <summary>
    ''' Adds assessment rows to the subjects setCourseSubject just created, with consecutive ids
    ''' starting from one getNewUnreservedId call. Each of the five Part 1 subjects gets five
    ''' assessments with the numeric arguments 5, 5, 5, 5 and 80, which total 100, sequence 1 to 5
    ''' and flag "Y". The two Part 2 subjects and the Part 3 subject get one co-scholastic row each,
    ''' with 0, sequence 1 and flag "N".
    ''' </summary>
    Private Sub setCourseSubjectAssessmentType(ByVal con As OleDbConnection, ByVal CourseId As Long, Optional ByVal sqlTran As Object = Nothing)
        Dim intSubject As Long = getCourseSubjectId(con, CourseId, gcnstPart1Id, gcnstEnglishId, sqlTran)
        ' Worked example: with a starting id of 100, English uses 100–104, Language2 105–109,
        ' Mathematics 110–114, Science 115–119, SocialScience 120–124, ArtEducation 125,
        ' HealthAndPhysicalEducation 126 and Discipline 127, for 28 rows in all.
        Dim intAssessment As Long = getNewUnreservedId("CourseSubjectAssessmentId", "USACourseSubjectAssessment", con, sqlTran)
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPenPaperTestId, 5, 1, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPortfolioId, 5, 3, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)
        intAssessment += 1
        ' The annual exam carries 80 against 5 for each of the four other assessments, so each
        ' Part 1 subject's figures add to 100.
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstAnnualExamId, 80, 5, "Y", sqlTran)

        ' Each subject id is resolved from its part and subject constants, not from the ids
        ' setCourseSubject produced, so it depends only on those rows being present in the
        ' transaction.
        intSubject = getCourseSubjectId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, sqlTran)
        ' intAssessment is incremented before every insert from here on, because the first insert
        ' above used the fetched id directly.
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPenPaperTestId, 5, 1, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPortfolioId, 5, 3, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstAnnualExamId, 80, 5, "Y", sqlTran)

        intSubject = getCourseSubjectId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPenPaperTestId, 5, 1, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPortfolioId, 5, 3, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstAnnualExamId, 80, 5, "Y", sqlTran)

        intSubject = getCourseSubjectId(con, CourseId, gcnstPart1Id, gcnstScienceId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPenPaperTestId, 5, 1, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPortfolioId, 5, 3, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstAnnualExamId, 80, 5, "Y", sqlTran)

        intSubject = getCourseSubjectId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPenPaperTestId, 5, 1, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstMultipleAssessmentId, 5, 2, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstPortfolioId, 5, 3, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstSubjectEnrichmentActivityId, 5, 4, "Y", sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstAnnualExamId, 80, 5, "Y", sqlTran)

        ' Part 2 and Part 3 subjects get a single co-scholastic entry with 0 and "N" instead of
        ' the five-part scheme used for Part 1 subjects.
        intSubject = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstCoScholasticId, 0, 1, "N", sqlTran)

        intSubject = getCourseSubjectId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstCoScholasticId, 0, 1, "N", sqlTran)

        ' Discipline is the only Part 3 subject, and its row takes the last id in the block,
        ' start+27 in the example above.
        intSubject = getCourseSubjectId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, sqlTran)
        intAssessment += 1
        addUSACourseSubjectAssessment(con, intAssessment, intSubject, gcnstCoScholasticId, 0, 1, "N", sqlTran)

    End Sub

End Class
