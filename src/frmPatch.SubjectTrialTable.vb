' Creates and seeds the USACourseSubjectTrial table during a patch run, using the OleDb connection
' the caller passes in. The routine first checks whether the table exists. It then builds the
' CREATE TABLE text in the shared strQry variable, creates the table and links it to the
' assessment, term and trial master tables. Next it resolves five course ids once. For each
' course, part, subject and assessment kind, it looks up a course-subject-assessment id and
' inserts trial rows with fixed ids from 101 to 380. Rows are written only on the run that creates
' the table, so a database that already has the table is left untouched.
Imports System.Data.OleDb
Imports eSSOnline
Imports System.Security.Cryptography
Imports Amazon.S3
Imports Amazon.S3.Model

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

#Region "Implementation of Patch 1.5.0 Jan 2020"
    ''' <summary>
    ''' Every helper call receives the same connection. The routine returns nothing: its only
    ''' effects are the new table, its three relations and 280 inserted rows. Rows go in by part:
    ''' part 1 for courses six through ten, then part 2 and part 3 across all five courses. The
    ''' fixed ids rise in that same order, so the last id written is 380.
    ''' </summary>
    Private Sub tableUSACourseSubjectTrial(ByVal con As OleDbConnection)
        ' The whole routine depends on this existence check. When the table is already present,
        ' nothing below runs, so neither the schema nor any seeded row is touched. A changed row
        ' list here therefore never reaches a database that was patched before. The check also
        ' makes a second patch run harmless for this table, because that run skips both the CREATE
        ' and the inserts, whose fixed primary keys would otherwise repeat.
        If isTableExists("USACourseSubjectTrial", con) = False Then
            ' The statement uses Jet SQL type names: long is a 32-bit integer and short is a
            ' 16-bit one. TrialOrder and MaxMark can therefore hold up to 32767, far above the
            ' largest values seeded here (order 6, mark 50). Every column is NOT NULL, so each
            ' insert must supply all six values. The primary key is a plain long with no
            ' autonumber, which is why every insert below passes an explicit id.
            strQry = " CREATE TABLE USACourseSubjectTrial (" & _
                       "  CourseSubjectTrialId long not null PRIMARY KEY , " & _
                       " CourseSubjectAssessmentId long not null , " & _
                       "TermId long not null , " & _
                       " TrialId long not null , TrialOrder short not null , " & _
                       " MaxMark short not null )"
            ' Relations and rows are added only when createNewTable reports True. On False the
            ' routine ends with no relation and no row, and it raises nothing itself. The
            ' relations are made before any insert, so every seeded row is written with the links
            ' to the assessment, term and trial tables already in place.
            If createNewTable(strQry, con) = True Then
                ' Links CourseSubjectAssessmentId to the same-named column of
                ' USACourseSubjectAssessment under an explicitly given constraint name. That table
                ' must already exist on this connection when this routine runs, because every
                ' assessment id inserted below refers to it.
                setRelation("USACourseSubjectTrial", "USACourseSubjectAssessment", "CourseSubjectAssessmentId", "CourseSubjectAssessmentId", con, "FKUSACourseSubTrialSubAssessCSBAssId")
                ' Links TermId to USATermMaster. The last argument is an empty string here and in
                ' the next call, so the constraint names for these two links are left to
                ' setRelation, unlike the explicitly named link before them.
                setRelation("USACourseSubjectTrial", "USATermMaster", "TermId", "TermId", con, "")
                ' Links TrialId to USATrialMaster. Every trial constant passed to the inserts
                ' below is stored in this column: PT1, PT2, PT3, NBS1, SEA1, half-yearly, annual,
                ' and the part 2 and part 3 trial ids.
                setRelation("USACourseSubjectTrial", "USATrialMaster", "TrialId", "TrialId", con, "")

                ' This variable is reused as scratch for every group. Each group first overwrites
                ' it with one lookup and then passes it to one to four inserts. Moving an insert
                ' above its group's lookup would therefore attach that row to the previous group's
                ' assessment. Nothing here checks the looked-up value before it is inserted.
                Dim lngCourseSubjectAssessmentId As Long
                ' The five course ids are read once, up front, from the mdlStart course constants
                ' and are then reused by every group. The part 2 and part 3 sections go back to
                ' these same variables rather than looking the courses up again.
                Dim lngCourseSixId As Long = getCourseId(con, mdlStart.gcnstCourseSix)
                Dim lngCourseSevenId As Long = getCourseId(con, mdlStart.gcnstCourseSeven)
                Dim lngCourseEightId As Long = getCourseId(con, mdlStart.gcnstCourseEight)
                Dim lngCourseNineId As Long = getCourseId(con, mdlStart.gcnstCourseNine)
                ' Course ten is the last course resolved. Only these five courses receive trial
                ' rows from this routine.
                Dim lngCourseTenId As Long = getCourseId(con, mdlStart.gcnstCourseTen)

                'tableUSACourseSubjectTrial
                'CourseSix -------------------------------------------------------------------------------------'
                'CourseSix-Pt1-English-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId, gcnstPeriodicalTestId)

                ' Courses six, seven and eight each get the same ten-row pattern for every part 1
                ' subject, starting here with English. The pattern is four periodical-test rows,
                ' two notebook rows, two enrichment rows, one half-yearly row and one annual row.
                ' The arguments follow the CREATE TABLE column order: trial id, assessment id,
                ' term, trial, order, max mark. So this first row is term 1, PT1, order 1, 50
                ' marks.
                addUSACourseSubjectTrial(101, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                ' PT2 in term 1 takes order 2, so it sorts after PT1 within the same term and
                ' assessment. Both periodical tests carry 50 marks.
                addUSACourseSubjectTrial(102, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                ' Term 2 restarts at order 1, so in part 1 TrialOrder is unique only within a
                ' term, not across the whole assessment. For example, ids 101 and 103 both have
                ' order 1 and differ only in TermId.
                addUSACourseSubjectTrial(103, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                ' This completes the periodical-test group for course six English with four rows,
                ' 101 to 104. That gives 100 periodical-test marks in each term (50 + 50).
                addUSACourseSubjectTrial(104, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-English-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId, gcnstNoteBookSubmissionId)
                ' Notebook submission gets one trial per term, both with order 3, which places it
                ' after the two periodical tests of the same term. Its max mark is 25, half that
                ' of a periodical test.
                addUSACourseSubjectTrial(105, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                ' The term 2 notebook row reuses gcnstNBS1TrialId. Only that one notebook trial
                ' constant is used in this routine, so the two notebook rows of an assessment are
                ' told apart by TermId alone.
                addUSACourseSubjectTrial(106, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-English-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId)
                ' Subject enrichment follows at order 4 with 25 marks in each term. Again there is
                ' one row per term under the same SEA1 trial id.
                addUSACourseSubjectTrial(107, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(108, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-English-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId, gcnstHalfYearlyExamId)
                ' The half-yearly exam exists only in term 1, at order 5 with 50 marks. With it,
                ' the term 1 maximum for course six English is 50 + 50 + 25 + 25 + 50 = 200.
                addUSACourseSubjectTrial(109, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-English-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId)
                ' The annual exam is the term 2 counterpart, at the same order 5 with 50 marks, so
                ' term 2 also sums to 200. Half-yearly and annual never share a term here, which
                ' is why reusing order 5 causes no clash. Course six English spans ids 101 to 110.
                addUSACourseSubjectTrial(110, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Language2-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id, gcnstPeriodicalTestId)

                ' Language2 repeats the English pattern for course six, ten ids further on. In
                ' courses six to eight, each subject starts at 101 + 60 × course position (0 for
                ' six) + 10 × subject position. Subject positions follow the order English,
                ' Language2, Language3, Mathematics, Science, SocialScience. Here that gives 101 +
                ' 0 + 10 = 111.
                addUSACourseSubjectTrial(111, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(112, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(113, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(114, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-Language2-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id, gcnstNoteBookSubmissionId)
                ' Notebook rows 115 and 116 mirror English's 105 and 106. Only the assessment id
                ' fetched just before differs; term, trial, order and mark are copied unchanged.
                addUSACourseSubjectTrial(115, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(116, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-Language2-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId)
                ' Enrichment rows 117 and 118 keep order 4 and 25 marks, matching English's 107
                ' and 108 apart from the assessment id.
                addUSACourseSubjectTrial(117, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(118, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-Language2-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id, gcnstHalfYearlyExamId)
                ' Half-yearly 119 and annual 120 close the Language2 block at its tenth id, 111 +
                ' 9 = 120.
                addUSACourseSubjectTrial(119, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Language2-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId)
                addUSACourseSubjectTrial(120, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Language3-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id, gcnstPeriodicalTestId)

                ' Language3 (subject position 2) starts at 101 + 20 = 121. It is seeded only for
                ' courses six, seven and eight; the course nine and ten sections cover five
                ' subjects without it.
                addUSACourseSubjectTrial(121, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(122, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(123, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(124, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-Language3-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id, gcnstNoteBookSubmissionId)
                ' Rows 125 and 126 are the Language3 notebook trials, order 3, one per term. They
                ' are inserted with whatever id the lookup just before returned; no check is made
                ' on it here.
                addUSACourseSubjectTrial(125, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(126, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-Language3-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(127, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(128, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-Language3-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id, gcnstHalfYearlyExamId)
                ' Language3 half-yearly 129 stays in term 1 at order 5, like every half-yearly row
                ' in courses six to eight.
                addUSACourseSubjectTrial(129, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Language3-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstLanguage3Id, gcnstAnnualExamId)
                ' Annual id 130 ends Language3 for course six. The next block moves to subject
                ' position 3.
                addUSACourseSubjectTrial(130, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseSix-Pt1-Mathematics-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId, gcnstPeriodicalTestId)

                ' Mathematics (subject position 3) starts at 101 + 30 = 131 and uses the identical
                ' ten-row layout.
                addUSACourseSubjectTrial(131, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(132, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(133, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(134, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-Mathematics-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId, gcnstNoteBookSubmissionId)
                ' Mathematics notebook rows 135 and 136 take order 3 with 25 marks, one per term.
                addUSACourseSubjectTrial(135, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(136, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-Mathematics-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(137, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(138, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-Mathematics-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId, gcnstHalfYearlyExamId)
                ' Half-yearly 139 sits in term 1 only. Together with annual 140 in term 2, each
                ' term has exactly five trials for this subject, with orders 1 to 5.
                addUSACourseSubjectTrial(139, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Mathematics-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(140, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Science-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId, gcnstPeriodicalTestId)

                ' Science (subject position 4) starts at 101 + 40 = 141.
                addUSACourseSubjectTrial(141, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(142, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(143, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(144, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-Science-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId, gcnstNoteBookSubmissionId)
                ' Science notebook rows 145 and 146, and enrichment rows 147 and 148, keep the
                ' shared orders 3 and 4 within each term.
                addUSACourseSubjectTrial(145, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(146, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-Science-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(147, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(148, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-Science-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(149, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-Science-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId)
                ' Annual 150 closes Science as the tenth id counted from 141.
                addUSACourseSubjectTrial(150, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseSix-Pt1-SocialScience-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId, gcnstPeriodicalTestId)

                ' SocialScience, the sixth and last part 1 subject for course six, starts at 101 +
                ' 50 = 151.
                addUSACourseSubjectTrial(151, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(152, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(153, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(154, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSix-Pt1-SocialScience-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(155, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(156, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSix-Pt1-SocialScience-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(157, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(158, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSix-Pt1-SocialScience-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId, gcnstHalfYearlyExamId)
                ' Half-yearly 159 is the last term 1 part 1 row of course six; only the annual row
                ' after it remains.
                addUSACourseSubjectTrial(159, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSix-Pt1-SocialScience-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId)
                ' With id 160, course six holds 60 part 1 trials (6 subjects × 10 rows), ending at
                ' 101 + 60 − 1. Summed over subjects, that gives 6 × 200 = 1200 marks in each
                ' term.
                addUSACourseSubjectTrial(160, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSeven-------------------------------------------------------------------------------------------------------------------------'
                'CourseSeven-Pt1-English-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId, gcnstPeriodicalTestId)

                ' Course seven (course position 1) starts at 101 + 60 = 161 and reuses the course
                ' six layout row for row. Only the course id given to each lookup changes, so
                ' subtracting 60 from a course seven trial id gives its course six twin.
                addUSACourseSubjectTrial(161, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(162, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(163, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(164, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-English-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId, gcnstNoteBookSubmissionId)
                ' Notebook rows 165 and 166 are 105 and 106 shifted by the course stride of 60.
                addUSACourseSubjectTrial(165, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(166, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-English-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(167, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(168, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-English-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId, gcnstHalfYearlyExamId)
                ' Half-yearly 169 corresponds to 109 in course six: same term, trial, order 5 and
                ' 50 marks.
                addUSACourseSubjectTrial(169, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-English-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(170, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Language2-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id, gcnstPeriodicalTestId)

                ' Language2 for course seven starts at 161 + 10 = 171.
                addUSACourseSubjectTrial(171, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(172, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(173, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(174, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-Language2-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(175, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(176, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-Language2-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(177, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(178, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-Language2-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id, gcnstHalfYearlyExamId)
                ' Language2 half-yearly 179 equals 119 + 60.
                addUSACourseSubjectTrial(179, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Language2-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId)
                addUSACourseSubjectTrial(180, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Language3-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id, gcnstPeriodicalTestId)

                ' Language3 for course seven starts at 161 + 20 = 181.
                addUSACourseSubjectTrial(181, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(182, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(183, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(184, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-Language3-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(185, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(186, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-Language3-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(187, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(188, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-Language3-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id, gcnstHalfYearlyExamId)
                ' Language3 half-yearly 189 equals 129 + 60.
                addUSACourseSubjectTrial(189, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Language3-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstLanguage3Id, gcnstAnnualExamId)
                addUSACourseSubjectTrial(190, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseSeven-Pt1-Mathematics-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId, gcnstPeriodicalTestId)

                ' Mathematics for course seven starts at 161 + 30 = 191.
                addUSACourseSubjectTrial(191, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(192, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(193, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(194, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-Mathematics-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(195, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(196, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-Mathematics-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(197, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(198, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-Mathematics-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(199, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Mathematics-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId)
                ' Mathematics annual 200 equals 140 + 60.
                addUSACourseSubjectTrial(200, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Science-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId, gcnstPeriodicalTestId)

                ' Science for course seven starts at 161 + 40 = 201.
                addUSACourseSubjectTrial(201, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(202, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(203, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(204, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-Science-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(205, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(206, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-Science-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(207, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(208, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-Science-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(209, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-Science-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId)
                ' Science annual 210 equals 150 + 60.
                addUSACourseSubjectTrial(210, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseSeven-Pt1-SocialScience-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId, gcnstPeriodicalTestId)

                ' SocialScience for course seven starts at 161 + 50 = 211.
                addUSACourseSubjectTrial(211, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(212, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(213, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(214, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseSeven-Pt1-SocialScience-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(215, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(216, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseSeven-Pt1-SocialScience-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(217, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(218, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseSeven-Pt1-SocialScience-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(219, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseSeven-Pt1-SocialScience-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId)
                ' Annual 220 closes course seven, 60 rows after course six ended at 160.
                addUSACourseSubjectTrial(220, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseEight-------------------------------------------------------------------------------------------------------------------------'
                'CourseEight-Pt1-English-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId, gcnstPeriodicalTestId)

                ' Course eight (course position 2) starts at 101 + 120 = 221. It is the last
                ' course to use the two-term, ten-row layout.
                addUSACourseSubjectTrial(221, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(222, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(223, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(224, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-English-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId, gcnstNoteBookSubmissionId)
                ' Notebook rows 225 and 226 equal 105 and 106 + 120, two course strides on.
                addUSACourseSubjectTrial(225, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(226, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-English-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(227, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(228, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-English-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(229, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-English-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(230, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Language2-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id, gcnstPeriodicalTestId)

                ' Language2 for course eight starts at 221 + 10 = 231.
                addUSACourseSubjectTrial(231, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(232, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(233, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(234, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-Language2-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(235, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(236, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-Language2-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(237, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(238, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-Language2-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id, gcnstHalfYearlyExamId)
                ' Language2 half-yearly 239 equals 119 + 120.
                addUSACourseSubjectTrial(239, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Language2-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId)
                addUSACourseSubjectTrial(240, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Language3-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id, gcnstPeriodicalTestId)

                ' Language3 for course eight starts at 221 + 20 = 241.
                addUSACourseSubjectTrial(241, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(242, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(243, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(244, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-Language3-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(245, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(246, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-Language3-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(247, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(248, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-Language3-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(249, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Language3-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstLanguage3Id, gcnstAnnualExamId)
                ' Annual 250 ends Language3 for course eight, the last Language3 row this routine
                ' seeds.
                addUSACourseSubjectTrial(250, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseEight-Pt1-Mathematics-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId, gcnstPeriodicalTestId)

                ' Mathematics for course eight starts at 221 + 30 = 251.
                addUSACourseSubjectTrial(251, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(252, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(253, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(254, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-Mathematics-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(255, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(256, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-Mathematics-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(257, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(258, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-Mathematics-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(259, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Mathematics-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(260, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Science-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId, gcnstPeriodicalTestId)

                ' Science for course eight starts at 221 + 40 = 261.
                addUSACourseSubjectTrial(261, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(262, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(263, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(264, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-Science-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(265, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(266, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-Science-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(267, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(268, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-Science-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(269, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-Science-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(270, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)


                'CourseEight-Pt1-SocialScience-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId, gcnstPeriodicalTestId)

                ' SocialScience for course eight starts at 221 + 50 = 271.
                addUSACourseSubjectTrial(271, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(272, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(273, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(274, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm2Id, mdlStart.gcnstPT2TrialId, 2, 50, con)

                'CourseEight-Pt1-SocialScience-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(275, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 3, 25, con)
                addUSACourseSubjectTrial(276, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstNBS1TrialId, 3, 25, con)

                'CourseEight-Pt1-SocialScience-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(277, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 4, 25, con)
                addUSACourseSubjectTrial(278, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstSEA1TrialId, 4, 25, con)

                'CourseEight-Pt1-SocialScience-HalfYearlyExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId, gcnstHalfYearlyExamId)
                addUSACourseSubjectTrial(279, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHalfYearlyExamTrialId, 5, 50, con)

                'CourseEight-Pt1-SocialScience-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId)
                ' Id 280 closes course eight. Courses six to eight therefore hold 3 × 60 = 180
                ' rows, ids 101 to 280, all in the two-term layout.
                addUSACourseSubjectTrial(280, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAnnualExamTrialId, 5, 50, con)

                'CourseNine---------------------------------------------------------------------------------------------------------------------------------------'
                'CourseNine-Pt1-English-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstEnglishId, gcnstPeriodicalTestId)

                ' Courses nine and ten switch layout. Every part 1 trial sits in term 1, and each
                ' subject gets six rows instead of ten: three periodical tests, one notebook, one
                ' enrichment and one annual. Course nine starts right after course eight, at 281.
                addUSACourseSubjectTrial(281, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(282, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                ' PT3 is used only in courses nine and ten, at order 3. The three periodical tests
                ' together carry 150 marks in term 1.
                addUSACourseSubjectTrial(283, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseNine-Pt1-English-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstEnglishId, gcnstNoteBookSubmissionId)
                ' With three periodical tests, the notebook row moves to order 4, one later than
                ' in courses six to eight. It stays at 25 marks, and there is no term 2 notebook
                ' row.
                addUSACourseSubjectTrial(284, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseNine-Pt1-English-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId)
                ' Enrichment shifts the same way, to order 5, still with 25 marks and only in term
                ' 1.
                addUSACourseSubjectTrial(285, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseNine-Pt1-English-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId)
                ' The annual exam is placed in term 1 at order 6, where courses six to eight put
                ' it in term 2, and there is no half-yearly row. The term 1 total for course nine
                ' English is 150 + 25 + 25 + 50 = 250.
                addUSACourseSubjectTrial(286, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'CourseNine-Pt1-Language2-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstLanguage2Id, gcnstPeriodicalTestId)

                ' Language2 for course nine begins at 281 + 6 = 287. The six-row stride gives
                ' subject k the start 281 + 6 × k, with k counted over English, Language2,
                ' Mathematics, Science, SocialScience.
                addUSACourseSubjectTrial(287, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(288, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(289, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseNine-Pt1-Language2-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstLanguage2Id, gcnstNoteBookSubmissionId)
                ' Language2 notebook 290 equals 284 + 6, one subject stride after English's
                ' notebook row.
                addUSACourseSubjectTrial(290, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseNine-Pt1-Language2-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(291, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseNine-Pt1-Language2-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId)
                addUSACourseSubjectTrial(292, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)


                'CourseNine-Pt1-Mathematics-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstMathematicsId, gcnstPeriodicalTestId)

                ' Mathematics is subject position 2 here, not 3 as in the earlier courses, because
                ' Language3 is absent: 281 + 12 = 293.
                addUSACourseSubjectTrial(293, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(294, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(295, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseNine-Pt1-Mathematics-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstMathematicsId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(296, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseNine-Pt1-Mathematics-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(297, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseNine-Pt1-Mathematics-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId)
                ' Mathematics annual 298 is again term 1, order 6, 50 marks.
                addUSACourseSubjectTrial(298, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'CourseNine-Pt1-Science-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstScienceId, gcnstPeriodicalTestId)

                ' Science starts at 281 + 18 = 299.
                addUSACourseSubjectTrial(299, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(300, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(301, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseNine-Pt1-Science-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(302, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseNine-Pt1-Science-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(303, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseNine-Pt1-Science-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(304, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)


                'CourseNine-Pt1-SocialScience-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstSocialScienceId, gcnstPeriodicalTestId)

                ' SocialScience starts at 281 + 24 = 305.
                addUSACourseSubjectTrial(305, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(306, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(307, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseNine-Pt1-SocialScience-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstSocialScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(308, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseNine-Pt1-SocialScience-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(309, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseNine-Pt1-SocialScience-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId)
                ' Annual 310 ends course nine after 5 subjects × 6 rows = 30 rows, with 5 × 250 =
                ' 1250 term 1 marks across its subjects.
                addUSACourseSubjectTrial(310, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'CourseTen----------------------------------------------------------------------------------------------------------------------------------------------------------------------------------------'
                'CourseTen-Pt1-English-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstEnglishId, gcnstPeriodicalTestId)

                ' Course ten starts at 311, 30 ids after course nine, and repeats the course nine
                ' layout exactly, with the course ten id in each lookup.
                addUSACourseSubjectTrial(311, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(312, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(313, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseTen-Pt1-English-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstEnglishId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(314, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseTen-Pt1-English-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(315, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseTen-Pt1-English-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(316, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'CourseTen-Pt1-Language2-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstLanguage2Id, gcnstPeriodicalTestId)

                ' Language2 for course ten starts at 311 + 6 = 317.
                addUSACourseSubjectTrial(317, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(318, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(319, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseTen-Pt1-Language2-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstLanguage2Id, gcnstNoteBookSubmissionId)
                ' Notebook 320 equals course nine's 290 + 30, the course stride for courses nine
                ' and ten.
                addUSACourseSubjectTrial(320, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseTen-Pt1-Language2-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(321, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseTen-Pt1-Language2-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId)
                ' Annual 322 stays in term 1 at order 6, as in course nine.
                addUSACourseSubjectTrial(322, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)


                'CourseTen-Pt1-Mathematics-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstMathematicsId, gcnstPeriodicalTestId)

                ' Mathematics for course ten starts at 311 + 12 = 323.
                addUSACourseSubjectTrial(323, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(324, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(325, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseTen-Pt1-Mathematics-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstMathematicsId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(326, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseTen-Pt1-Mathematics-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(327, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseTen-Pt1-Mathematics-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(328, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'CourseTen-Pt1-Science-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstScienceId, gcnstPeriodicalTestId)

                ' Science for course ten starts at 311 + 18 = 329.
                addUSACourseSubjectTrial(329, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(330, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(331, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseTen-Pt1-Science-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(332, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseTen-Pt1-Science-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(333, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseTen-Pt1-Science-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId)
                addUSACourseSubjectTrial(334, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)


                'CourseTen-Pt1-SocialScience-PeriodicalTest '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstSocialScienceId, gcnstPeriodicalTestId)

                ' SocialScience for course ten starts at 311 + 24 = 335.
                addUSACourseSubjectTrial(335, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT1TrialId, 1, 50, con)
                addUSACourseSubjectTrial(336, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT2TrialId, 2, 50, con)
                addUSACourseSubjectTrial(337, lngCourseSubjectAssessmentId, mdlStart.gcnstTerm1Id, mdlStart.gcnstPT3TrialId, 3, 50, con)

                'CourseTen-Pt1-SocialScience-NoteBookSubmission '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstSocialScienceId, gcnstNoteBookSubmissionId)
                addUSACourseSubjectTrial(338, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstNBS1TrialId, 4, 25, con)

                'CourseTen-Pt1-SocialScience-SubjectEnrichmentActivity '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId)
                addUSACourseSubjectTrial(339, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstSEA1TrialId, 5, 25, con)

                'CourseTen-Pt1-SocialScience-AnnualExam '
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId)
                ' Annual 340 is the last part 1 trial. Part 1 totals 180 + 30 + 30 = 240 rows, ids
                ' 101 to 340.
                addUSACourseSubjectTrial(340, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAnnualExamTrialId, 6, 50, con)

                'Pt2----------------------------------------------------------------------------------------------------------------------------------'
                'Part2-CourseSix-WorkEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId)
                ' Part 2 groups use the CoScholastic assessment. Each takes one row per term, with
                ' orders 1 and 2 and a max mark of 0, so these trials add nothing to any sum of
                ' MaxMark. Each course gets three subjects × two rows = 6 ids, so course position
                ' c starts at 341 + 6 × c; course six is 341 to 346.
                addUSACourseSubjectTrial(341, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstWETrialId, 1, 0, con)
                ' The term 2 row has order 2 instead of restarting at 1 as in part 1. Within one
                ' part 2 subject, TrialOrder is therefore unique across both terms.
                addUSACourseSubjectTrial(342, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstWETrialId, 2, 0, con)

                'Part2-CourseSix-ArtEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId)
                ' Art education follows with its own trial constant, ids 343 and 344.
                addUSACourseSubjectTrial(343, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAETrialId, 1, 0, con)
                addUSACourseSubjectTrial(344, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAETrialId, 2, 0, con)

                'Part2-CourseSix-HealthAndPhysicalEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId)
                ' Health and physical education, ids 345 and 346, closes course six part 2.
                addUSACourseSubjectTrial(345, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con)
                addUSACourseSubjectTrial(346, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con)

                'Part2-CourseSeven-WorkEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId)
                ' Course seven part 2 starts at 341 + 6 = 347.
                addUSACourseSubjectTrial(347, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstWETrialId, 1, 0, con)
                addUSACourseSubjectTrial(348, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstWETrialId, 2, 0, con)

                'Part2-CourseSeven-ArtEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(349, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAETrialId, 1, 0, con)
                addUSACourseSubjectTrial(350, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAETrialId, 2, 0, con)

                'Part2-CourseSeven-HealthAndPhysicalEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(351, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con)
                addUSACourseSubjectTrial(352, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con)

                'Part2-CourseEight-WorkEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId)
                ' Course eight part 2 starts at 341 + 12 = 353.
                addUSACourseSubjectTrial(353, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstWETrialId, 1, 0, con)
                addUSACourseSubjectTrial(354, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstWETrialId, 2, 0, con)

                'Part2-CourseEight-ArtEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(355, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAETrialId, 1, 0, con)
                addUSACourseSubjectTrial(356, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAETrialId, 2, 0, con)

                'Part2-CourseEight-HealthAndPhysicalEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(357, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con)
                addUSACourseSubjectTrial(358, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con)

                'Part2-CourseNine-WorkEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId)
                ' Course nine part 2 starts at 341 + 18 = 359. Unlike its part 1 rows, it gets a
                ' trial in term 2 as well.
                addUSACourseSubjectTrial(359, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstWETrialId, 1, 0, con)
                addUSACourseSubjectTrial(360, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstWETrialId, 2, 0, con)

                'Part2-CourseNine-ArtEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(361, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAETrialId, 1, 0, con)
                addUSACourseSubjectTrial(362, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAETrialId, 2, 0, con)

                'Part2-CourseNine-HealthAndPhysicalEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(363, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con)
                addUSACourseSubjectTrial(364, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con)

                'Part2-CourseTen-WorkEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart2Id, gcnstWorkEducationId, gcnstCoScholasticId)
                ' Course ten part 2 starts at 341 + 24 = 365, ending part 2 at 370 after 5 × 6 =
                ' 30 rows.
                addUSACourseSubjectTrial(365, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstWETrialId, 1, 0, con)
                addUSACourseSubjectTrial(366, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstWETrialId, 2, 0, con)

                'Part2-CourseTen-ArtEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(367, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstAETrialId, 1, 0, con)
                addUSACourseSubjectTrial(368, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstAETrialId, 2, 0, con)

                'Part2-CourseTen-HealthAndPhysicalEducation-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(369, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con)
                addUSACourseSubjectTrial(370, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con)

                'Pt3----------------------------------------------------------------------------------------------------------------------------------'
                'Part3-CourseSix-Discipline-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSixId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId)
                ' Part 3 has a single subject, Discipline, under CoScholastic. It has the same
                ' two-row, 0-mark, orders 1 and 2 shape as part 2, so each course takes two ids
                ' starting at 371 + 2 × c.
                addUSACourseSubjectTrial(371, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con)
                addUSACourseSubjectTrial(372, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con)

                'Part3-CourseSeven-Discipline-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseSevenId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId)
                ' Course seven part 3 takes 371 + 2 = 373 and 374.
                addUSACourseSubjectTrial(373, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con)
                addUSACourseSubjectTrial(374, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con)

                'Part3-CourseEight-Discipline-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseEightId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId)
                addUSACourseSubjectTrial(375, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con)
                addUSACourseSubjectTrial(376, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con)

                'Part3-CourseNine-Discipline-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseNineId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId)
                ' Course nine part 3 takes 371 + 6 = 377 and 378, again covering both terms even
                ' though its part 1 rows are term 1 only.
                addUSACourseSubjectTrial(377, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con)
                addUSACourseSubjectTrial(378, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con)

                'Part3-CourseTen-Discipline-CoScholastic'
                lngCourseSubjectAssessmentId = getCourseSubjectAssessmentId(con, lngCourseTenId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId)
                ' Course ten part 3 takes 379 and 380. Id 380 is the last written, so 101 to 380
                ' holds 280 rows with no gaps, and a new row needs an id from 381 upward to stay
                ' clear of the primary key. Because of the existence check, such a row would
                ' appear only in databases where this table does not yet exist.
                addUSACourseSubjectTrial(379, lngCourseSubjectAssessmentId, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con)
                addUSACourseSubjectTrial(380, lngCourseSubjectAssessmentId, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con)


            End If
        End If

    End Sub
#End Region

End Class
