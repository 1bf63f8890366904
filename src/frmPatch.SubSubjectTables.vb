' Seeds one course's subject-trial rows and creates the Jet tables that hold sub-subject trials,
' their mark entries, per-tool marks and per-user sub-subject rights. It then applies the
' user-rights table and two USAUploadMark fields to every academic-year database. Each table
' method follows one pattern: isTableExists guards the work, the CREATE TABLE text is built in the
' shared strQry variable, and setRelation adds foreign keys only when createNewTable reports
' success. The foreign keys form a chain from USACourseSubSubjectTrial through
' USASubSubjectTrialMarkEntry to its EntryBy and detail tables and on to
' USASubSubjectToolMarkEntryDet, so a parent table has to exist before a child's relations can be
' made. version_1_1_0_32 walks the years listed in conReg and opens each year's file in turn on
' the shared concurrentyear connection.
Imports System.Data.OleDb

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' To Insert Subject Trailwise
    ''' </summary>
    Private Sub setCourseSubjectAssessment(con As OleDbConnection, ByVal CourseId As Long, Optional ByVal sqlTran As Object = Nothing)
        ' Inserts 51 rows for one course: nine Term1 trials for each of five Part1 subjects (45
        ' rows) and two trials each for gcnstArtEducationId, gcnstHealthAndPhysicalEducationId and
        ' gcnstDisciplineId (6 rows). subjid is fetched again whenever the assessment type
        ' changes, and each following insert uses it until the next lookup.
        Dim subjid As Long = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstEnglishId, gcnstPenPaperTestId, sqlTran)
        ' Only one id is requested here, and each later row takes the previous id plus one. With a
        ' first id N, the rows get N through N+50, so that whole range has to be unused in
        ' USACourseSubjectTrial when this runs. sqlTran is passed unchanged to every lookup and
        ' insert.
        Dim Courssubjtrialid As Long = getNewUnreservedId("CourseSubjectTrialId", "USACourseSubjectTrial", con, sqlTran)
        ' The fifth argument runs 1 to 9 across a subject's nine Term1 trials and restarts at 1
        ' for the next subject. The sixth argument is 25 for every trial except the annual exam's
        ' 50, so each Part1 subject's values add up to 8 × 25 + 50 = 250.
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)
        ' Switching subjid here makes the three gcnstMA trials attach to the multiple-assessment
        ' row of the same subject, not to the pen-paper row used just above.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstEnglishId, gcnstMultipleAssessmentId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)
        ' The portfolio and enrichment assessments each get a single trial, with orders 7 and 8.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstEnglishId, gcnstPortfolioId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstEnglishId, gcnstSubjectEnrichmentActivityId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)
        ' The annual exam trial closes each Part1 block with order 9 and 50 in place of 25.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstEnglishId, gcnstAnnualExamId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)

        ' Repeats the English nine-trial pattern for gcnstLanguage2Id; only the subject in the
        ' lookups differs, and the ids continue from the English block, covering N+9 to N+17.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, gcnstPenPaperTestId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, gcnstMultipleAssessmentId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, gcnstPortfolioId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, gcnstSubjectEnrichmentActivityId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstLanguage2Id, gcnstAnnualExamId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)

        ' Same pattern for gcnstMathematicsId, ids N+18 to N+26.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, gcnstPenPaperTestId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, gcnstMultipleAssessmentId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, gcnstPortfolioId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, gcnstSubjectEnrichmentActivityId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstMathematicsId, gcnstAnnualExamId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)

        ' Same pattern for gcnstScienceId, ids N+27 to N+35.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstScienceId, gcnstPenPaperTestId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstScienceId, gcnstMultipleAssessmentId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstScienceId, gcnstPortfolioId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstScienceId, gcnstSubjectEnrichmentActivityId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstScienceId, gcnstAnnualExamId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)


        ' Same pattern for gcnstSocialScienceId, ids N+36 to N+44.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, gcnstPenPaperTestId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT1TrialId, 1, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT2TrialId, 2, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPPT3TrialId, 3, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, gcnstMultipleAssessmentId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA1TrialId, 4, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA2TrialId, 5, 25, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstMA3TrialId, 6, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, gcnstPortfolioId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstPF1TrialId, 7, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, gcnstSubjectEnrichmentActivityId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstSEA1TrialId, 8, 25, con, sqlTran)
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart1Id, gcnstSocialScienceId, gcnstAnnualExamId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAnnualExamTrialId, 9, 50, con, sqlTran)

        ' Part2 and Part3 rows differ from Part1. Each subject has a single gcnstCoScholasticId
        ' assessment, and the same trial constant is used for gcnstTerm1Id and gcnstTerm2Id with
        ' orders 1 and 2. The sixth argument is 0. These two rows take ids N+45 and N+46.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstArtEducationId, gcnstCoScholasticId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstAETrialId, 1, 0, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm2Id, gcnstAETrialId, 2, 0, con, sqlTran)

        ' Ids N+47 and N+48.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart2Id, gcnstHealthAndPhysicalEducationId, gcnstCoScholasticId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstHPETrialId, 1, 0, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm2Id, gcnstHPETrialId, 2, 0, con, sqlTran)

        ' The only gcnstPart3Id subject; its two rows take N+49 and N+50, the last of the 51 ids.
        subjid = getCourseSubjectAssessmentId(con, CourseId, gcnstPart3Id, gcnstDisciplineId, gcnstCoScholasticId, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm1Id, gcnstDisciplineTrialId, 1, 0, con, sqlTran)
        Courssubjtrialid = Courssubjtrialid + 1
        addUSACourseSubjectTrial(Courssubjtrialid, subjid, gcnstTerm2Id, gcnstDisciplineTrialId, 2, 0, con, sqlTran)
    End Sub
    ''' <summary>
    ''' To Create USACourseSubSubjectTrial table
    ''' </summary>
    Private Sub tableUSACourseSubSubjectTrial(ByVal con As OleDbConnection)
        ' The existence check lets this run again on a database that already has the table without
        ' altering it.
        If isTableExists("USACourseSubSubjectTrial", con) = False Then
            ' Each row ties a sub-subject (SubjectId) to one course subject trial and its course
            ' subject, with a required MaxScore and an optional SubSubjectOrder.
            strQry = " CREATE TABLE USACourseSubSubjectTrial ( " _
                  & " CourseSubSubjectTrialId long not null PRIMARY KEY , " _
                  & " CourseSubjectTrialId long not null , CourseSubjectId long not null , SubjectId long not null , MaxScore short not null , SubSubjectOrder short  null ) "
            ' Relations are made only when this call created the table, so a table that already
            ' existed keeps whatever keys it has. USACourseSubjectTrial, USACourseSubject and
            ' USASubjectMaster must already exist.
            If createNewTable(strQry, con) Then
                setRelation("USACourseSubSubjectTrial", "USACourseSubjectTrial", "CourseSubjectTrialId", "CourseSubjectTrialId", con, "FKUSACourseSubSubjectTrialCourseSubjectTrialId")
                setRelation("USACourseSubSubjectTrial", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "FKUSACourseSubSubjectTrialCourseSubjectId")
                setRelation("USACourseSubSubjectTrial", "USASubjectMaster", "SubjectId", "SubjectId", con, "FKUSACourseSubSubjectTrialSubjectId")
            End If
        End If
    End Sub
    ''' <summary>
    ''' To Create USASubSubjectTrialMarkEntry table
    ''' </summary>
    Private Sub tableUSASubSubjectTrialMarkEntry(ByVal con As OleDbConnection)
        ' Marks for a sub-subject trial are grouped under one header row per trial, course subject
        ' and term. EntryBy and MarkEntryDet rows hang off its SubSubjectTrialEntryId.
        If isTableExists("USASubSubjectTrialMarkEntry", con) = False Then
            strQry = " CREATE TABLE USASubSubjectTrialMarkEntry ( " _
                  & " SubSubjectTrialEntryId long not null PRIMARY KEY , " _
                  & " CourseSubSubjectTrialId long not null , CourseSubjectId long not null , TermId long not null )"
            If createNewTable(strQry, con) Then
                ' Requires USACourseSubSubjectTrial, so tableUSACourseSubSubjectTrial must have
                ' run on this connection first.
                setRelation("USASubSubjectTrialMarkEntry", "USACourseSubSubjectTrial", "CourseSubSubjectTrialId", "CourseSubSubjectTrialId", con, "FKUSASubSubjectTrialMarkEntryCourseSubSubjectTrialId")
                setRelation("USASubSubjectTrialMarkEntry", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "FKUSASubSubjectTrialMarkEntryCourseSubjectId")
                setRelation("USASubSubjectTrialMarkEntry", "USATermMaster", "TermId", "TermId", con, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' To Create USASubSubjectTrialEntryBy table
    ''' </summary>
    Private Sub tableUSASubSubjectTrialEntryBy(ByVal con As OleDbConnection)
        If isTableExists("USASubSubjectTrialEntryBy", con) = False Then
            ' For each mark-entry header, records the division it is for, the UserId and the
            ' EntryDate; StaffId may be null.
            strQry = " CREATE TABLE USASubSubjectTrialEntryBy ( " _
                  & " SubSubjectTrialEntryById long not null PRIMARY KEY , " _
                  & " SubSubjectTrialEntryId long not null , DivisionId long not null , StaffId long null , UserId long not  null , EntryDate date not  null )"
            ' The relations point at USASubSubjectTrialMarkEntry, Divisions and StaffsRel, which
            ' all need to exist first.
            If createNewTable(strQry, con) Then
                setRelation("USASubSubjectTrialEntryBy", "USASubSubjectTrialMarkEntry", "SubSubjectTrialEntryId", "SubSubjectTrialEntryId", con, "FKUSASubSubjectTrialEntryBySubSubjectTrialEntryId")
                setRelation("USASubSubjectTrialEntryBy", "Divisions", "DivisionId", "DivisionId", con, "FKUSASubSubjectTrialEntryByAdmissionNo")
                setRelation("USASubSubjectTrialEntryBy", "StaffsRel", "StaffId", "StaffId", con, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' To Create USASubSubjectTrialMarkEntryDet table
    ''' </summary>
    Private Sub tableUSASubSubjectTrialMarkEntryDet(ByVal con As OleDbConnection)
        If isTableExists("USASubSubjectTrialMarkEntryDet", con) = False Then
            ' Holds one detail row per student per mark-entry header. Mark, MarkInPer and GradeId
            ' may all be null, so a row can carry a mark, a grade, or neither, while Attendance is
            ' a required single character.
            strQry = " CREATE TABLE USASubSubjectTrialMarkEntryDet ( " _
                  & " SubSubjectTrialEntryDetId long not null PRIMARY KEY , " _
                  & " SubSubjectTrialEntryId long not null , AdmissionNo long not null , Mark decimal(8,2)  null , " _
                  & "MarkInPer decimal(8,2) null , " _
                  & " GradeId long null , Attendance Char(1) not null )"
            ' AdmissionNo is tied to StudentsUSA and GradeId to USAGradeMaster, so those tables
            ' must be present along with USASubSubjectTrialMarkEntry.
            If createNewTable(strQry, con) Then
                setRelation("USASubSubjectTrialMarkEntryDet", "USASubSubjectTrialMarkEntry", "SubSubjectTrialEntryId", "SubSubjectTrialEntryId", con, "FKUSASubSubjectTrialMarkEntryDetSubSubjectTrialEntryId")
                setRelation("USASubSubjectTrialMarkEntryDet", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "FKUSASubSubjectTrialMarkEntryDetAdmissionNo")
                setRelation("USASubSubjectTrialMarkEntryDet", "USAGradeMaster", "GradeId", "GradeId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' To Create USACourseSubSubjectTrialTool table
    ''' </summary>
    Private Sub tableUSACourseSubSubjectTrialTool(ByVal con As OleDbConnection)
        If isTableExists("USACourseSubSubjectTrialTool", con) = False Then
            ' Splits a sub-subject trial into tools. Each row names a ToolId, a required MaxMark
            ' and ToolOrder, and a one-character ShowToolInReportCard flag.
            strQry = " CREATE TABLE USACourseSubSubjectTrialTool ( " _
                  & " CourseSubSubjectTrialToolId long not null PRIMARY KEY , " _
                  & " CourseSubSubjectTrialId long not null , ToolId long not null ,  " _
                  & "MaxMark short not null , " _
                  & "ToolOrder short not null , " _
                  & "ShowToolInReportCard char(1) not null) "
            ' Depends on USACourseSubSubjectTrial and USAToolMaster already existing.
            If createNewTable(strQry, con) Then
                setRelation("USACourseSubSubjectTrialTool", "USACourseSubSubjectTrial", "CourseSubSubjectTrialId", "CourseSubSubjectTrialId", con, "FKUSACSSUBTralToolCSTrailCSSUBTrialId")
                setRelation("USACourseSubSubjectTrialTool", "USAToolMaster", "ToolId", "ToolId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' To Create USASubSubjectToolMarkEntryDet table
    ''' </summary>
    Private Sub tableUSASubSubjectToolMarkEntryDet(ByVal con As OleDbConnection)
        If isTableExists("USASubSubjectToolMarkEntryDet", con) = False Then
            ' Holds per-tool marks beneath a student's trial detail row. One
            ' USASubSubjectTrialMarkEntryDet row can have a row here for each tool set up for that
            ' trial in USACourseSubSubjectTrialTool.
            strQry = " CREATE TABLE USASubSubjectToolMarkEntryDet ( " _
                  & " SubSubjectToolEntryDetId long not null PRIMARY KEY , " _
                  & " SubSubjectTrialEntryDetId long not null , CourseSubSubjectTrialToolId long not null ,  Mark decimal(8,2)  null , " _
                  & "MarkInPer decimal(8,2) null , " _
                  & " GradeId long null ) "
            ' Needs both USASubSubjectTrialMarkEntryDet and USACourseSubSubjectTrialTool to be
            ' created first, which makes this the last table in the chain.
            If createNewTable(strQry, con) Then
                setRelation("USASubSubjectToolMarkEntryDet", "USASubSubjectTrialMarkEntryDet", "SubSubjectTrialEntryDetId", "SubSubjectTrialEntryDetId", con, "FKUSASUBToolMEDetSubjectTrialMESubjectTrialEntryDetId")
                setRelation("USASubSubjectToolMarkEntryDet", "USACourseSubSubjectTrialTool", "CourseSubSubjectTrialToolId", "CourseSubSubjectTrialToolId", con, "FKUSASUBToolMEDetSubjectTrialToolSubjectTrialToolId")
                setRelation("USASubSubjectToolMarkEntryDet", "USAGradeMaster", "GradeId", "GradeId", con, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Applies schema changes to every academic-year database rather than to a single connection
    ''' passed in.
    ''' </summary>
    Private Sub version_1_1_0_32()
        ' Years come from conReg with the highest AcademicYearID first, so the latest year's file
        ' is updated before older ones.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        ' With no rows in AcademicYear the loop body never runs and no year file is opened.
        For i As Integer = 0 To dt.Rows.Count - 1
            ' ConnectionString can only be changed on a closed OleDbConnection. A connection left
            ' open by the previous pass, or by earlier code, is therefore closed first.
            If concurrentyear IsNot Nothing AndAlso concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            ' The path is gDataPath, then SCHOOL, then getConShort of the year's Description, then
            ' .mdb. It is opened through the Jet 4.0 OLE DB provider, and the database password
            ' comes from Decrypt at run time.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i).Item("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            ' Creates USAUserPowerSubSubject in this year's file if it is missing.
            tableUSAUserPowerSubSubject(concurrentyear)
            ' UserId is added as a nullable long, so existing USAUploadMark rows stay valid
            ' without a value.
            createNewField(concurrentyear, "USAUploadMark", "UserId", "long null", -1)
            ' The relation to USASubjectMaster is attempted only when createNewField returns True,
            ' meaning this pass added SubSubjectId. It maps SubSubjectId onto SubjectId.
            If createNewField(concurrentyear, "USAUploadMark", "SubSubjectId", "long NULL", -1) Then
                setRelation("USAUploadMark", "USASubjectMaster", "SubSubjectId", "SubjectId", concurrentyear, "FKUSASubjectMasterUSAUploadMarkSubSubjectId")
                If Err.Number <> 0 Then setErrorOut(Err.Number)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Creates the per-user sub-subject rights table in whichever database con points at;
    ''' version_1_1_0_32 calls it once for each year file.
    ''' </summary>
    Private Sub tableUSAUserPowerSubSubject(con As OleDbConnection)
        If isTableExists("USAUserPowerSubSubject", con) = False Then
            ' Each row grants one UserId a sub-subject (SubjectId) of one course subject in one
            ' division.
            strQry = " CREATE TABLE USAUserPowerSubSubject ( " _
                  & " UserPowerSubSubjectId long not null PRIMARY KEY , " _
                  & " UserId long not null , CourseSubjectId long not null , DivisionId long not null,  " _
                  & "SubjectId long not null ) "
            ' Foreign keys go to USACourseSubject, Divisions and USASubjectMaster; UserId gets no
            ' relation here.
            If createNewTable(strQry, con) Then
                setRelation("USAUserPowerSubSubject", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USAUserPowerSubSubject", "Divisions", "DivisionId", "DivisionId", con, "")
                setRelation("USAUserPowerSubSubject", "USASubjectMaster", "SubjectId", "SubjectId", con, "")
            End If
        End If
    End Sub
End Class
