' Creates and seeds two lookup tables, USACourseSubject and USAAssessmentMaster, only when they
' are missing from the database behind the given OleDb connection. Each method builds its CREATE
' TABLE text in the shared strQry field and calls createNewTable. Seed rows are written only if
' that call reports success. The course-subject seeding resolves course and course-part ids
' through getCourseId and getCoursePartId and skips any part reported as -1. The assessment
' seeding fills the shared ht Hashtable one row at a time and hands it to saveRecords.
Imports System.Data.OleDb
Imports eSS_User_Database
Imports RALLEREL.mdlGeneral
Imports RALLEREL.mdlGeneral_GDMS
Imports Amazon
Imports Amazon.S3
Imports Amazon.S3.Transfer
Imports Newtonsoft.Json
Imports Microsoft.ReportingServices.RdlExpressions.ExpressionHostObjectModel

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

#Region "Tables CheckList"

    ''' <summary>
    ''' Seeds run only on the call that creates the table, so running the patch again against an
    ''' existing table adds or corrects nothing. Rows get fixed CourseSubjectId values from 101 to
    ''' 148 rather than generated ones.
    ''' </summary>
    Private Sub tableUSACourseSubject(ByVal con As OleDbConnection)
        If Not isTableExists("USACourseSubject", con) Then
            ' ReportCardSubject is a one-character flag, and every row seeded here sets it to "Y".
            ' SlOrder is a short that orders subjects within a course across all its parts.
            strQry = " CREATE TABLE USACourseSubject " &
                    "( " &
                    " CourseSubjectId long not null PRIMARY KEY , " &
                    " CoursePartId long not null , SubjectId long not null , " &
                    " SlOrder short not null , ReportCardSubject char(1) not null " &
                    ") "
            ' Relations and rows are added only after a successful create, so a failed create
            ' leaves this method with nothing further to do.
            If createNewTable(strQry, con) Then
                ' These two relations tie CoursePartId to USACoursePart and SubjectId to
                ' USASubjectMaster.
                setRelation("USACourseSubject", "USACoursePart", "CoursePartId", "CoursePartId", con, "")
                setRelation("USACourseSubject", "USASubjectMaster", "SubjectId", "SubjectId", con, "")
                ' The variable names are shifted by one from the constants they hold. lngCourseId
                ' holds the gcnstCourseSix id, VI_lngCourseId holds Seven, VII holds Eight, VIII
                ' holds Nine and IX holds Ten.
                Dim lngCoursePartId, lngCourseId As Long
                lngCourseId = getCourseId(con, gcnstCourseSix)
                Dim VI_lngCourseId As Long = getCourseId(con, gcnstCourseSeven)
                Dim VII_lngCourseId As Long = getCourseId(con, gcnstCourseEight)
                Dim VIII_lngCourseId As Long = getCourseId(con, gcnstCourseNine)
                Dim IX_lngCourseId As Long = getCourseId(con, gcnstCourseTen)

                ' Part 1 gives courses Six, Seven and Eight six subjects each, with SlOrder 1 to 6
                ' and ids 101–106, 107–112 and 113–118.
                lngCoursePartId = getCoursePartId(con, lngCourseId, gcnstPart1Id)
                ' getCoursePartId returns -1 when the course has no such part, and those rows are
                ' skipped. Their fixed ids are then left unused rather than handed to later rows,
                ' so CourseSubjectId can have gaps.
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 101, lngCoursePartId, gcnstEnglishId, 1, "Y")
                    addUSACourseSubject(con, 102, lngCoursePartId, gcnstLanguage2Id, 2, "Y")
                    addUSACourseSubject(con, 103, lngCoursePartId, gcnstLanguage3Id, 3, "Y")
                    addUSACourseSubject(con, 104, lngCoursePartId, gcnstMathematicsId, 4, "Y")
                    addUSACourseSubject(con, 105, lngCoursePartId, gcnstScienceId, 5, "Y")
                    addUSACourseSubject(con, 106, lngCoursePartId, gcnstSocialScienceId, 6, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VI_lngCourseId, gcnstPart1Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 107, lngCoursePartId, gcnstEnglishId, 1, "Y")
                    addUSACourseSubject(con, 108, lngCoursePartId, gcnstLanguage2Id, 2, "Y")
                    addUSACourseSubject(con, 109, lngCoursePartId, gcnstLanguage3Id, 3, "Y")
                    addUSACourseSubject(con, 110, lngCoursePartId, gcnstMathematicsId, 4, "Y")
                    addUSACourseSubject(con, 111, lngCoursePartId, gcnstScienceId, 5, "Y")
                    addUSACourseSubject(con, 112, lngCoursePartId, gcnstSocialScienceId, 6, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VII_lngCourseId, gcnstPart1Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 113, lngCoursePartId, gcnstEnglishId, 1, "Y")
                    addUSACourseSubject(con, 114, lngCoursePartId, gcnstLanguage2Id, 2, "Y")
                    addUSACourseSubject(con, 115, lngCoursePartId, gcnstLanguage3Id, 3, "Y")
                    addUSACourseSubject(con, 116, lngCoursePartId, gcnstMathematicsId, 4, "Y")
                    addUSACourseSubject(con, 117, lngCoursePartId, gcnstScienceId, 5, "Y")
                    addUSACourseSubject(con, 118, lngCoursePartId, gcnstSocialScienceId, 6, "Y")
                End If
                ' Courses Nine and Ten get no gcnstLanguage3Id row. Mathematics moves up to
                ' SlOrder 3 and the part holds five subjects (ids 119–123 and 124–128).
                lngCoursePartId = getCoursePartId(con, VIII_lngCourseId, gcnstPart1Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 119, lngCoursePartId, gcnstEnglishId, 1, "Y")
                    addUSACourseSubject(con, 120, lngCoursePartId, gcnstLanguage2Id, 2, "Y")
                    addUSACourseSubject(con, 121, lngCoursePartId, gcnstMathematicsId, 3, "Y")
                    addUSACourseSubject(con, 122, lngCoursePartId, gcnstScienceId, 4, "Y")
                    addUSACourseSubject(con, 123, lngCoursePartId, gcnstSocialScienceId, 5, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, IX_lngCourseId, gcnstPart1Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 124, lngCoursePartId, gcnstEnglishId, 1, "Y")
                    addUSACourseSubject(con, 125, lngCoursePartId, gcnstLanguage2Id, 2, "Y")
                    addUSACourseSubject(con, 126, lngCoursePartId, gcnstMathematicsId, 3, "Y")
                    addUSACourseSubject(con, 127, lngCoursePartId, gcnstScienceId, 4, "Y")
                    addUSACourseSubject(con, 128, lngCoursePartId, gcnstSocialScienceId, 5, "Y")
                End If

                ' Part 2 SlOrder continues after Part 1 so the order stays contiguous per course.
                ' Courses Six to Eight use 7–9 after their six Part 1 subjects, and courses Nine
                ' and Ten use 6–8 after their five. Ids run from 129 to 143.
                lngCoursePartId = getCoursePartId(con, lngCourseId, gcnstPart2Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 129, lngCoursePartId, gcnstWorkEducationId, 7, "Y")
                    addUSACourseSubject(con, 130, lngCoursePartId, gcnstArtEducationId, 8, "Y")
                    addUSACourseSubject(con, 131, lngCoursePartId, gcnstHealthAndPhysicalEducationId, 9, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VI_lngCourseId, gcnstPart2Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 132, lngCoursePartId, gcnstWorkEducationId, 7, "Y")
                    addUSACourseSubject(con, 133, lngCoursePartId, gcnstArtEducationId, 8, "Y")
                    addUSACourseSubject(con, 134, lngCoursePartId, gcnstHealthAndPhysicalEducationId, 9, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VII_lngCourseId, gcnstPart2Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 135, lngCoursePartId, gcnstWorkEducationId, 7, "Y")
                    addUSACourseSubject(con, 136, lngCoursePartId, gcnstArtEducationId, 8, "Y")
                    addUSACourseSubject(con, 137, lngCoursePartId, gcnstHealthAndPhysicalEducationId, 9, "Y")
                End If
                ' The shift to 6–8 here matches the missing third-language row in Part 1 for this
                ' course.
                lngCoursePartId = getCoursePartId(con, VIII_lngCourseId, gcnstPart2Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 138, lngCoursePartId, gcnstWorkEducationId, 6, "Y")
                    addUSACourseSubject(con, 139, lngCoursePartId, gcnstArtEducationId, 7, "Y")
                    addUSACourseSubject(con, 140, lngCoursePartId, gcnstHealthAndPhysicalEducationId, 8, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, IX_lngCourseId, gcnstPart2Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 141, lngCoursePartId, gcnstWorkEducationId, 6, "Y")
                    addUSACourseSubject(con, 142, lngCoursePartId, gcnstArtEducationId, 7, "Y")
                    addUSACourseSubject(con, 143, lngCoursePartId, gcnstHealthAndPhysicalEducationId, 8, "Y")
                End If

                ' Part 3 holds only the Discipline subject, ids 144–148. Its SlOrder is 10 for
                ' courses Six to Eight and 9 for Nine and Ten. For example, course Nine ends up
                ' with 1–5 in Part 1, 6–8 in Part 2 and 9 here.
                lngCoursePartId = getCoursePartId(con, lngCourseId, gcnstPart3Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 144, lngCoursePartId, gcnstDisciplineId, 10, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VI_lngCourseId, gcnstPart3Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 145, lngCoursePartId, gcnstDisciplineId, 10, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VII_lngCourseId, gcnstPart3Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 146, lngCoursePartId, gcnstDisciplineId, 10, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, VIII_lngCourseId, gcnstPart3Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 147, lngCoursePartId, gcnstDisciplineId, 9, "Y")
                End If
                lngCoursePartId = getCoursePartId(con, IX_lngCourseId, gcnstPart3Id)
                If lngCoursePartId <> -1 Then
                    addUSACourseSubject(con, 148, lngCoursePartId, gcnstDisciplineId, 9, "Y")
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Follows the same create-once pattern and seeds six assessments with ids 1 to 6.
    ''' AssessmentType is "E" for Half Yearly Exam and Annual Exam and "I" for the other four rows.
    ''' </summary>
    Private Sub tableUSAAssessmentMaster(ByVal con As OleDbConnection)
        If Not isTableExists("USAAssessmentMaster", con) Then
            ' AssessmentShort allows 20 characters. The longest seeded short name, "Subject
            ' Enrichment", is 18.
            strQry = " CREATE TABLE USAAssessmentMaster " &
                    "( " &
                    " AssessmentId long not null PRIMARY KEY , " &
                    " AssessmentName text(50) not null ," &
                    " AssessmentShort text(20) not null , " &
                    " AssessmentType char(1) not null" &
                    " )"
            If createNewTable(strQry, con) Then
                ' A fresh Hashtable is needed per row because Hashtable.Add throws
                ' ArgumentException when a key is already present. Reusing one table would fail on
                ' the second "AssessmentId".
                ht = New Hashtable
                ht.Add("AssessmentId", 1)
                ' Text values pass through strSQL before being stored, while the numeric id is
                ' added as a plain integer.
                ht.Add("AssessmentName", strSQL("Periodical Test"))
                ht.Add("AssessmentShort", strSQL("Periodical Test"))
                ht.Add("AssessmentType", strSQL("I"))
                ' Each row is saved at once with identical extra arguments, so only the contents
                ' of ht differ between the six calls.
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
                ht = New Hashtable
                ht.Add("AssessmentId", 2)
                ht.Add("AssessmentName", strSQL("Note Book Submission"))
                ht.Add("AssessmentShort", strSQL("Note Book"))
                ht.Add("AssessmentType", strSQL("I"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
                ht = New Hashtable
                ht.Add("AssessmentId", 3)
                ht.Add("AssessmentName", strSQL("Subject Enrichment Activity"))
                ht.Add("AssessmentShort", strSQL("Subject Enrichment"))
                ht.Add("AssessmentType", strSQL("I"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
                ht = New Hashtable
                ht.Add("AssessmentId", 4)
                ht.Add("AssessmentName", strSQL("Half Yearly Exam"))
                ht.Add("AssessmentShort", strSQL("Half Yearly Exam"))
                ht.Add("AssessmentType", strSQL("E"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
                ht = New Hashtable
                ht.Add("AssessmentId", 5)
                ht.Add("AssessmentName", strSQL("Annual Exam"))
                ht.Add("AssessmentShort", strSQL("Annual Exam"))
                ht.Add("AssessmentType", strSQL("E"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
                ht = New Hashtable
                ht.Add("AssessmentId", 6)
                ' "CS" is the only short name that differs from the long form by more than
                ' trimming, and the row is still typed "I" like the periodic assessments.
                ht.Add("AssessmentName", strSQL("Co-Scholastic"))
                ht.Add("AssessmentShort", strSQL("CS"))
                ht.Add("AssessmentType", strSQL("I"))
                saveRecords("USAAssessmentMaster", ht, "", concurrentyear, Nothing)
            End If
        End If
    End Sub

#End Region

End Class
