' Creates the USACourseSubjectAssessment table and fills it with a fixed grading plan, once, the
' first time a patch run finds the table missing. The single method checks that the table exists,
' builds the CREATE TABLE text, links the new table to USACourseSubject and USAAssessmentMaster,
' and then inserts 150 rows with hard-coded keys 101 to 250. Each row names a course-subject, one
' assessment, its weight, its place in the sequence and whether it counts toward promotion.
' Course-subject ids are looked up from course, part and subject constants defined outside this
' file, so those related rows must already be in place before this runs.
Imports System.Data.OleDb
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works only on the connection it is given and returns nothing, so the caller cannot tell
    ''' whether the table was created, skipped or only partly filled. All seeding happens inside the
    ''' two guards below, so a run that finds the table already present inserts no rows at all.
    ''' </summary>
    Private Sub tableUSACourseSubjectAssessment(ByVal con As OleDbConnection)
        ' This existence check is the only guard against running twice. If a previous run created
        ' the table but stopped partway through the inserts, this check skips the whole block, and
        ' the missing rows are never added later.
        If isTableExists("USACourseSubjectAssessment", con) = False Then
            ' strQry is not declared in this method, so it is shared state that this assignment
            ' overwrites. Weightage and AssessmentOrder are short columns, and ConsiderPromotion
            ' is a one-character flag that takes "Y" or "N" below. The primary key has no
            ' automatic numbering, so every insert must supply its own unique id.
            strQry = " CREATE TABLE USACourseSubjectAssessment ( " _
                    & " CourseSubjectAssessmentId long not null PRIMARY KEY , " _
                    & " CourseSubjectId long not null , AssessmentId long not null , " _
                    & " Weightage short not null , AssessmentOrder short not null , " _
                    & " ConsiderPromotion char(1) not null )"
            ' Relations and rows are added only when createNewTable returns True. If it reports
            ' failure, this method ends quietly with no relations and no data.
            If createNewTable(strQry, con) Then
                ' Relates the table's CourseSubjectId to the column of the same name in
                ' USACourseSubject. The next call does the same for AssessmentId and
                ' USAAssessmentMaster. Both run before any insert, so every inserted id has to
                ' match rows those tables already hold.
                setRelation("USACourseSubjectAssessment", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USACourseSubjectAssessment", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "")

                ' One variable is reused for every block. Each block assigns it from
                ' getCourseSubjectId just before its inserts, so when you move or copy a block,
                ' keep its lookup with it.
                Dim lngCourseSubjectId As Long
                ' Each grade's course id is looked up once here and reused for its Part 1, Part 2
                ' and Part 3 subjects further down. This saves five lookups per grade.
                Dim lngCourseSixId As Long = getCourseId(con, gcnstCourseSix)
                Dim lngCourseSevenId As Long = getCourseId(con, gcnstCourseSeven)
                Dim lngCourseEightId As Long = getCourseId(con, gcnstCourseEight)
                Dim lngCourseNineId As Long = getCourseId(con, gcnstCourseNine)
                Dim lngCourseTenId As Long = getCourseId(con, gcnstCourseTen)

                ' Grades six to eight follow one template for each of six Part 1 subjects, with
                ' five rows per subject. Those rows are the periodical test (10), notebook
                ' submission (5), enrichment activity (5), half-yearly exam (80) and annual exam
                ' (80). That gives 6 × 5 × 3 = 90 rows with keys 101 to 190.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId)
                ' The arguments are, in order: the connection, the explicit primary key, the
                ' course-subject id, the assessment id, the weightage, the AssessmentOrder and the
                ' ConsiderPromotion flag. Keys rise by one per row, and any new row needs a key
                ' above 250 or a renumbering, or the primary key will reject it.
                addUSACourseSubjectAssessment(con, 101, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 102, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 103, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                ' The three smaller items add up to 10 + 5 + 5 = 20. Each exam carries 80, so
                ' either exam combined with those three items totals 100.
                addUSACourseSubjectAssessment(con, 104, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                ' In every subject, AssessmentOrder follows the key sequence, running 1 to 5. If
                ' you insert or remove an assessment, renumber the orders for that subject so they
                ' stay consecutive.
                addUSACourseSubjectAssessment(con, 105, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' This is the same five-row template as above, applied to the second language for
                ' grade six. Only the keys (106 to 110) and the course-subject id change.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id)
                addUSACourseSubjectAssessment(con, 106, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 107, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 108, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 109, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 110, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Applies the grade-six template to the third language, keys 111 to 115. Grades
                ' nine and ten have no row for this subject below.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id)
                addUSACourseSubjectAssessment(con, 111, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 112, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 113, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 114, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 115, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Mathematics for grade six, keys 116 to 120, using the same weights and order.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId)
                addUSACourseSubjectAssessment(con, 116, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 117, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 118, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 119, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 120, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Science for grade six, keys 121 to 125.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId)
                addUSACourseSubjectAssessment(con, 121, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 122, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 123, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 124, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 125, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Social science closes grade six at key 130. That is 30 rows, six subjects of
                ' five assessments each.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId)
                addUSACourseSubjectAssessment(con, 126, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 127, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 128, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 129, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 130, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Grade seven repeats grade six exactly, with keys 131 to 160, using the
                ' grade-seven course id fetched earlier. Only the key range and the course id
                ' differ.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId)
                addUSACourseSubjectAssessment(con, 131, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 132, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 133, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 134, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 135, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id)
                addUSACourseSubjectAssessment(con, 136, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 137, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 138, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 139, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 140, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id)
                addUSACourseSubjectAssessment(con, 141, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 142, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 143, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 144, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 145, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId)
                addUSACourseSubjectAssessment(con, 146, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 147, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 148, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 149, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 150, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId)
                addUSACourseSubjectAssessment(con, 151, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 152, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 153, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 154, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 155, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId)
                addUSACourseSubjectAssessment(con, 156, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 157, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 158, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 159, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 160, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Grade eight repeats the same six-subject template with keys 161 to 190. This
                ' ends the five-assessment plan.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId)
                addUSACourseSubjectAssessment(con, 161, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 162, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 163, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 164, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 165, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id)
                addUSACourseSubjectAssessment(con, 166, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 167, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 168, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 169, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 170, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id)
                addUSACourseSubjectAssessment(con, 171, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 172, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 173, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 174, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 175, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId)
                addUSACourseSubjectAssessment(con, 176, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 177, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 178, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 179, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 180, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId)
                addUSACourseSubjectAssessment(con, 181, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 182, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 183, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 184, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 185, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId)
                addUSACourseSubjectAssessment(con, 186, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 187, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 188, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 189, lngCourseSubjectId, gcnstHalfYearlyExamId, 80, 4, "Y")
                addUSACourseSubjectAssessment(con, 190, lngCourseSubjectId, gcnstAnnualExamId, 80, 5, "Y")

                ' Grades nine and ten use a shorter plan: five subjects, since the third language
                ' is left out, and four assessments each, since there is no half-yearly exam. That
                ' gives 5 × 4 × 2 = 40 rows with keys 191 to 230.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart1Id, gcnstEnglishId)
                addUSACourseSubjectAssessment(con, 191, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 192, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 193, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                ' With no half-yearly exam, the annual exam takes order 4 instead of 5. Its weight
                ' is still 80, so the four weights total 10 + 5 + 5 + 80 = 100.
                addUSACourseSubjectAssessment(con, 194, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' The second language follows English directly. There is no third-language block,
                ' so the keys continue at 195 with no gap.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart1Id, gcnstLanguage2Id)
                addUSACourseSubjectAssessment(con, 195, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 196, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 197, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 198, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' Mathematics for grade nine, keys 199 to 202.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart1Id, gcnstMathematicsId)
                addUSACourseSubjectAssessment(con, 199, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 200, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 201, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 202, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' Science for grade nine, keys 203 to 206.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart1Id, gcnstScienceId)
                addUSACourseSubjectAssessment(con, 203, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 204, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 205, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 206, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' Social science ends grade nine at key 210. That is 20 rows, five subjects of
                ' four assessments each.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart1Id, gcnstSocialScienceId)
                addUSACourseSubjectAssessment(con, 207, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 208, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 209, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 210, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' Grade ten repeats the grade-nine plan with keys 211 to 230, using the same
                ' subjects, weights and orders.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart1Id, gcnstEnglishId)
                addUSACourseSubjectAssessment(con, 211, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 212, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 213, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                ' The annual exam is again fourth, with a weight of 80, for grade-ten English. The
                ' next three subjects repeat this pattern up to key 230.
                addUSACourseSubjectAssessment(con, 214, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart1Id, gcnstLanguage2Id)
                addUSACourseSubjectAssessment(con, 215, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 216, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 217, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 218, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart1Id, gcnstMathematicsId)
                addUSACourseSubjectAssessment(con, 219, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 220, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 221, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 222, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart1Id, gcnstScienceId)
                addUSACourseSubjectAssessment(con, 223, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 224, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 225, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 226, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart1Id, gcnstSocialScienceId)
                addUSACourseSubjectAssessment(con, 227, lngCourseSubjectId, gcnstPeriodicalTestId, 10, 1, "Y")
                addUSACourseSubjectAssessment(con, 228, lngCourseSubjectId, gcnstNoteBookSubmissionId, 5, 2, "Y")
                addUSACourseSubjectAssessment(con, 229, lngCourseSubjectId, gcnstSubjectEnrichmentActivityId, 5, 3, "Y")
                addUSACourseSubjectAssessment(con, 230, lngCourseSubjectId, gcnstAnnualExamId, 80, 4, "Y")

                ' Part 2 subjects get a single co-scholastic assessment each. These are work
                ' education, art education, and health and physical education, for every grade
                ' from six to ten: 3 × 5 = 15 rows with keys 231 to 245.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart2Id, gcnstWorkEducationId)
                ' A weight of 0 and the flag "N" keep these rows out of any total that sums
                ' weights or filters on ConsiderPromotion = "Y". Order is 1 because each of these
                ' subjects has only one assessment.
                addUSACourseSubjectAssessment(con, 231, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart2Id, gcnstArtEducationId)
                addUSACourseSubjectAssessment(con, 232, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId)
                addUSACourseSubjectAssessment(con, 233, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

                ' Grade seven's three Part 2 subjects, keys 234 to 236. Each one is looked up just
                ' before its insert, so every pair stays self-contained.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart2Id, gcnstWorkEducationId)
                addUSACourseSubjectAssessment(con, 234, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart2Id, gcnstArtEducationId)
                addUSACourseSubjectAssessment(con, 235, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId)
                addUSACourseSubjectAssessment(con, 236, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

                ' Grade eight's Part 2 subjects, keys 237 to 239.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart2Id, gcnstWorkEducationId)
                addUSACourseSubjectAssessment(con, 237, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart2Id, gcnstArtEducationId)
                addUSACourseSubjectAssessment(con, 238, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId)
                addUSACourseSubjectAssessment(con, 239, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

                ' Grade nine's Part 2 subjects, keys 240 to 242. Unlike Part 1, this set is the
                ' same size in every grade.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart2Id, gcnstWorkEducationId)
                addUSACourseSubjectAssessment(con, 240, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart2Id, gcnstArtEducationId)
                addUSACourseSubjectAssessment(con, 241, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId)
                addUSACourseSubjectAssessment(con, 242, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

                ' Grade ten's Part 2 subjects, keys 243 to 245. This ends the Part 2 range.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart2Id, gcnstWorkEducationId)
                addUSACourseSubjectAssessment(con, 243, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart2Id, gcnstArtEducationId)
                addUSACourseSubjectAssessment(con, 244, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId)
                addUSACourseSubjectAssessment(con, 245, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

                ' Part 3 has one subject, discipline, with one co-scholastic row per grade from
                ' six to ten: keys 246 to 250. The total comes to 90 + 40 + 15 + 5 = 150 rows,
                ' which fills every key from 101 to 250.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSixId, gcnstPart3Id, gcnstDisciplineId)
                ' Discipline uses the same co-scholastic settings as Part 2: weight 0, order 1 and
                ' flag "N". It therefore adds nothing to a weighted score and does not count
                ' toward promotion.
                addUSACourseSubjectAssessment(con, 246, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseSevenId, gcnstPart3Id, gcnstDisciplineId)
                addUSACourseSubjectAssessment(con, 247, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseEightId, gcnstPart3Id, gcnstDisciplineId)
                addUSACourseSubjectAssessment(con, 248, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseNineId, gcnstPart3Id, gcnstDisciplineId)
                addUSACourseSubjectAssessment(con, 249, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")
                ' Grade ten's discipline row takes key 250, the highest key this method uses. Any
                ' later row needs a key above 250.
                lngCourseSubjectId = getCourseSubjectId(con, lngCourseTenId, gcnstPart3Id, gcnstDisciplineId)
                addUSACourseSubjectAssessment(con, 250, lngCourseSubjectId, gcnstCoScholasticId, 0, 1, "N")

            End If
        End If

    End Sub
End Class
