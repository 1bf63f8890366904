' Creates and seeds fixed master tables for grades, assessment tools, criteria, trials and course
' parts through an OLE DB connection, each only when isTableExists reports the table absent. Each
' method follows the same sequence: build the CREATE TABLE statement in the shared strQry field,
' run it with createNewTable, and only on success link columns with setRelation and insert
' hard-coded rows. Grade rows are built in the shared ht Hashtable and written with saveRecords,
' while the other tables go through their own add helpers. The related tables named in
' setRelation, such as USAGradeTypeMaster, USAAssessmentMaster, Courses and USAPartMaster, are not
' created here. Only tableUSATrialMaster acts on a table that already exists, by calling
' modifyUSATrialMaster.
Imports System.Data.OleDb

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Creates USAGradeMaster and inserts sixteen grades split across three grade types (1, 2 and
    ''' 3); GradeId runs 1 to 16 across all types while GradeSlNo restarts at 1 for each type.
    ''' </summary>
    Private Sub tableUSAGradeMaster(ByVal con As OleDbConnection)
        ' Seeding sits inside the existence check, so a second run neither recreates the table nor
        ' inserts duplicate GradeId primary keys.
        If (isTableExists("USAGradeMaster", con) = False) Then
            ' GradeName is text(5), enough for the two-character names used; GradePoint,
            ' MinPercentage, MaxPercentage and GradeRemarks accept nulls because only grade type 3
            ' uses percentage bands.
            strQry = " CREATE TABLE USAGradeMaster ( " & _
                    " GradeId long not null PRIMARY KEY , " & _
                    " GradeSlNo short not null , GradeName text(5) not null , GradeTypeId long not null , GradePoint short  null , MinPercentage short  null , MaxPercentage short  null , GradeRemarks text(30)  null ) "
            ' If createNewTable reports failure, no relation is set and no rows are inserted.
            If (createNewTable(strQry, con)) Then
                ' Links GradeTypeId to USAGradeTypeMaster; every seeded row uses GradeTypeId 1, 2
                ' or 3.
                Call setRelation("USAGradeMaster", "USAGradeTypeMaster", "GradeTypeId", "GradeTypeId", con, "")

                ' A fresh Hashtable is needed for each row because Hashtable.Add throws on a key
                ' that is already present, so reusing the previous table would fail on the first
                ' Add.
                ht = New Hashtable
                ht.Add("GradeId", 1)
                ht.Add("GradeSlNo", 1)
                ' Text values pass through strSQL while numbers and DBNull.Value are added as they
                ' are.
                ht.Add("GradeName", strSQL("A"))
                ht.Add("GradeTypeId", 1)
                ht.Add("GradePoint", 3)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                ' Every row is saved with the same trailing arguments (empty string,
                ' concurrentyear, Nothing); only the table contents change.
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' Grade type 1 holds three grades whose points fall as the serial rises: A=3, B=2,
                ' C=1, so GradePoint equals 4 minus GradeSlNo.
                ht = New Hashtable
                ht.Add("GradeId", 2)
                ht.Add("GradeSlNo", 2)
                ht.Add("GradeName", strSQL("B"))
                ht.Add("GradeTypeId", 1)
                ht.Add("GradePoint", 2)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 3)
                ht.Add("GradeSlNo", 3)
                ht.Add("GradeName", strSQL("C"))
                ht.Add("GradeTypeId", 1)
                ht.Add("GradePoint", 1)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' Grade type 2 starts here: GradeId continues at 4 but GradeSlNo restarts at 1,
                ' and its five grades A to E carry points 5 down to 1 (GradePoint = 6 −
                ' GradeSlNo).
                ht = New Hashtable
                ht.Add("GradeId", 4)
                ht.Add("GradeSlNo", 1)
                ht.Add("GradeName", strSQL("A"))
                ht.Add("GradeTypeId", 2)
                ht.Add("GradePoint", 5)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 5)
                ht.Add("GradeSlNo", 2)
                ht.Add("GradeName", strSQL("B"))
                ht.Add("GradeTypeId", 2)
                ht.Add("GradePoint", 4)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 6)
                ht.Add("GradeSlNo", 3)
                ht.Add("GradeName", strSQL("C"))
                ht.Add("GradeTypeId", 2)
                ht.Add("GradePoint", 3)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 7)
                ht.Add("GradeSlNo", 4)
                ht.Add("GradeName", strSQL("D"))
                ht.Add("GradeTypeId", 2)
                ht.Add("GradePoint", 2)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' E closes grade type 2 with the lowest point, 1, matching the last grade of the
                ' other two types.
                ht = New Hashtable
                ht.Add("GradeId", 8)
                ht.Add("GradeSlNo", 5)
                ht.Add("GradeName", strSQL("E"))
                ht.Add("GradeTypeId", 2)
                ht.Add("GradePoint", 1)
                ht.Add("MinPercentage", DBNull.Value)
                ht.Add("MaxPercentage", DBNull.Value)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' Grade type 3 holds eight grades with integer percentage bands that meet without
                ' gaps, from 91–100 down to 0–32, and GradePoint = 9 − GradeSlNo; for example a
                ' score of 85 falls in 81–90, grade A2, point 7.
                ht = New Hashtable
                ht.Add("GradeId", 9)
                ht.Add("GradeSlNo", 1)
                ht.Add("GradeName", strSQL("A1"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 8)
                ht.Add("MinPercentage", 91)
                ht.Add("MaxPercentage", 100)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' A2 sits one band below A1: its MaxPercentage 90 is one less than A1's
                ' MinPercentage 91, the same one-step gap kept between every neighbouring band.
                ht = New Hashtable
                ht.Add("GradeId", 10)
                ht.Add("GradeSlNo", 2)
                ht.Add("GradeName", strSQL("A2"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 7)
                ht.Add("MinPercentage", 81)
                ht.Add("MaxPercentage", 90)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 11)
                ht.Add("GradeSlNo", 3)
                ht.Add("GradeName", strSQL("B1"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 6)
                ht.Add("MinPercentage", 71)
                ht.Add("MaxPercentage", 80)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' B2 covers 61–70; each band from A1 to C2 spans ten whole percentages.
                ht = New Hashtable
                ht.Add("GradeId", 12)
                ht.Add("GradeSlNo", 4)
                ht.Add("GradeName", strSQL("B2"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 5)
                ht.Add("MinPercentage", 61)
                ht.Add("MaxPercentage", 70)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 13)
                ht.Add("GradeSlNo", 5)
                ht.Add("GradeName", strSQL("C1"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 4)
                ht.Add("MinPercentage", 51)
                ht.Add("MaxPercentage", 60)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("GradeId", 14)
                ht.Add("GradeSlNo", 6)
                ht.Add("GradeName", strSQL("C2"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 3)
                ht.Add("MinPercentage", 41)
                ht.Add("MaxPercentage", 50)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' The D band is narrower than the others, 33 to 40 (eight values), so that E can
                ' take everything below 33.
                ht = New Hashtable
                ht.Add("GradeId", 15)
                ht.Add("GradeSlNo", 7)
                ht.Add("GradeName", strSQL("D"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 2)
                ht.Add("MinPercentage", 33)
                ht.Add("MaxPercentage", 40)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)

                ' E is the floor band, 0 to 32, so any non-negative score up to 100 lands in
                ' exactly one type 3 grade.
                ht = New Hashtable
                ht.Add("GradeId", 16)
                ht.Add("GradeSlNo", 8)
                ht.Add("GradeName", strSQL("E"))
                ht.Add("GradeTypeId", 3)
                ht.Add("GradePoint", 1)
                ht.Add("MinPercentage", 0)
                ht.Add("MaxPercentage", 32)
                ht.Add("GradeRemarks", DBNull.Value)
                saveRecords("USAGradeMaster", ht, "", concurrentyear, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates USAToolMaster and fills it with 37 named tools whose ToolId values run without gaps
    ''' from 101 to 137.
    ''' </summary>
    Private Sub tableUSAToolMaster(ByVal con As OleDbConnection)
        If (isTableExists("USAToolMaster", con) = False) Then
            ' ToolName is text(50); the longest seeded name, "Attitude towards school, society and
            ' nation", has 43 characters.
            strQry = " CREATE TABLE USAToolMaster ( " & _
                    " ToolId long not null PRIMARY KEY , " & _
                    " ToolName text(50) not null ) "
            ' Ids are literals rather than generated, so inserting a new tool in the middle of the
            ' list means renumbering the ones after it or picking an id above 137.
            If (createNewTable(strQry, con)) Then
                Call addUSAToolMaster(101, "Class Response", con)
                Call addUSAToolMaster(102, "Commentaries", con)
                Call addUSAToolMaster(103, "Comparison and contract", con)
                Call addUSAToolMaster(104, "Contextual research projects", con)
                Call addUSAToolMaster(105, "Detailed study of topics", con)
                Call addUSAToolMaster(106, "Experimental work", con)
                Call addUSAToolMaster(107, "Field tour", con)
                Call addUSAToolMaster(108, "Group work", con)
                Call addUSAToolMaster(109, "Home assignments", con)
                Call addUSAToolMaster(110, "Individual Assessment", con)
                Call addUSAToolMaster(111, "Lab Activities", con)
                Call addUSAToolMaster(112, "Listenig skills", con)
                Call addUSAToolMaster(113, "Model making", con)
                Call addUSAToolMaster(114, "Open book test", con)
                Call addUSAToolMaster(115, "Peer assessment", con)
                Call addUSAToolMaster(116, "Planing or Designing Experiments", con)
                Call addUSAToolMaster(117, "Practical Assessment", con)
                Call addUSAToolMaster(118, "Reading Skills", con)
                Call addUSAToolMaster(119, "Research Projects", con)
                Call addUSAToolMaster(120, "Science Quiz", con)
                Call addUSAToolMaster(121, "Secondary sources", con)
                Call addUSAToolMaster(122, "Seminar", con)
                Call addUSAToolMaster(123, "Source based analysis", con)
                Call addUSAToolMaster(124, "Speaking skills", con)
                Call addUSAToolMaster(125, "Symposium", con)
                Call addUSAToolMaster(126, "Theory based Activity", con)
                Call addUSAToolMaster(127, "Unit test", con)
                Call addUSAToolMaster(128, "Using authentic Sources", con)
                Call addUSAToolMaster(129, "Writing Skills", con)
                ' Entries 130 to 137 name conduct traits rather than assessment activities but
                ' share the same table and id range.
                Call addUSAToolMaster(130, "Attendance", con)
                Call addUSAToolMaster(131, "Sincerity", con)
                Call addUSAToolMaster(132, "Behaviour", con)
                Call addUSAToolMaster(133, "Values", con)
                Call addUSAToolMaster(134, "Tidiness", con)
                Call addUSAToolMaster(135, "Respectfulness for Rules & Regulations", con)
                Call addUSAToolMaster(136, "Attitude towards school, society and nation", con)
                Call addUSAToolMaster(137, "Punctuality", con)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates USACriteriaMaster and seeds 55 criteria with CriteriaId values 101 to 155 in the
    ''' order written.
    ''' </summary>
    Private Sub tableUSACriteriaMaster(ByVal con As OleDbConnection)
        If (isTableExists("USACriteriaMaster", con) = False) Then
            ' CriteriaName is limited to 50 characters like ToolName; the seeded names are well
            ' under that limit.
            strQry = " CREATE TABLE USACriteriaMaster ( " & _
                    " CriteriaId long not null PRIMARY KEY , " & _
                    " CriteriaName text(50) not null ) "
            ' As with the other tables, the seed rows are only written when createNewTable
            ' succeeds, so a failed CREATE leaves the table empty or absent.
            If (createNewTable(strQry, con)) Then
                Call addUSACriteriaMaster(101, "Listening comprehension", con)
                Call addUSACriteriaMaster(102, "Prepared speech", con)
                Call addUSACriteriaMaster(103, "Conversation or Dialogue", con)
                Call addUSACriteriaMaster(104, "Short, long, question - answers", con)
                Call addUSACriteriaMaster(105, "Creative writing", con)
                Call addUSACriteriaMaster(106, "Reports", con)
                Call addUSACriteriaMaster(107, "Newspaper articles", con)
                Call addUSACriteriaMaster(108, "Diary entries", con)
                Call addUSACriteriaMaster(109, "Poetry", con)
                Call addUSACriteriaMaster(110, "Debates", con)
                Call addUSACriteriaMaster(111, "Oratory", con)
                Call addUSACriteriaMaster(112, "Recitation", con)
                Call addUSACriteriaMaster(113, "Information gathering", con)
                Call addUSACriteriaMaster(114, "Deductive reasoning", con)
                Call addUSACriteriaMaster(115, "Analysis and Synthesis", con)
                Call addUSACriteriaMaster(116, "Presentations", con)
                Call addUSACriteriaMaster(117, "Problem solving, MCQ", con)
                Call addUSACriteriaMaster(118, "Data handling and Analysis", con)
                Call addUSACriteriaMaster(119, "Investigate projects", con)
                Call addUSACriteriaMaster(120, "Math lab activities", con)
                Call addUSACriteriaMaster(121, "Chart/Models", con)
                Call addUSACriteriaMaster(122, "Group projects", con)
                Call addUSACriteriaMaster(123, "MCQ", con)
                Call addUSACriteriaMaster(124, "Descriptive", con)
                Call addUSACriteriaMaster(125, "Setting Experiments", con)
                Call addUSACriteriaMaster(126, "Making observations", con)
                Call addUSACriteriaMaster(127, "Handling data", con)
                Call addUSACriteriaMaster(128, "Making deductions", con)
                Call addUSACriteriaMaster(129, "Working safely", con)
                Call addUSACriteriaMaster(130, "Primary texts", con)
                Call addUSACriteriaMaster(131, "Class work", con)
                Call addUSACriteriaMaster(132, "Newspaper Test", con)
                Call addUSACriteriaMaster(133, "Open Defence", con)
                Call addUSACriteriaMaster(134, "Lab Experts", con)
                Call addUSACriteriaMaster(135, "Record", con)
                Call addUSACriteriaMaster(136, "Viva", con)
                Call addUSACriteriaMaster(137, "Behaviour in the lab", con)
                Call addUSACriteriaMaster(138, "Activities-Text based", con)
                Call addUSACriteriaMaster(139, "Homework", con)
                ' Ids 141 to 147 cover language items (pronunciation through vocabulary) and
                ' follow straight on from 140 with no gap.
                Call addUSACriteriaMaster(140, "Discussion", con)
                Call addUSACriteriaMaster(141, "Pronunciation", con)
                Call addUSACriteriaMaster(142, "Fluency", con)
                Call addUSACriteriaMaster(143, "Comprehension", con)
                Call addUSACriteriaMaster(144, "Handwriting", con)
                Call addUSACriteriaMaster(145, "Grammar", con)
                Call addUSACriteriaMaster(146, "Spelling", con)
                Call addUSACriteriaMaster(147, "Vocabulary", con)
                Call addUSACriteriaMaster(148, "Oral", con)
                Call addUSACriteriaMaster(149, "Worksheet", con)
                Call addUSACriteriaMaster(150, "Quiz", con)
                Call addUSACriteriaMaster(151, "Project work", con)
                Call addUSACriteriaMaster(152, "Written Project Reports", con)
                Call addUSACriteriaMaster(153, "Powerpoint Presentation", con)
                Call addUSACriteriaMaster(154, "Survey Analysis", con)
                ' 155 is the last id, so the criteria list holds exactly 55 rows.
                Call addUSACriteriaMaster(155, "Perfomance of Activity", con)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates USATrialMaster with eleven trials (ids 101 to 111), each tied to an AssessmentId;
    ''' when the table already exists it calls modifyUSATrialMaster instead.
    ''' </summary>
    Private Sub tableUSATrialMaster(ByVal con As OleDbConnection)
        If (isTableExists("USATrialMaster", con) = False) Then
            ' vbTab between the column name and its type acts as whitespace in the SQL text, just
            ' like the spaces used elsewhere.
            strQry = " CREATE TABLE USATrialMaster ( " & _
                    " TrialId" & vbTab & "long not null PRIMARY KEY , " & _
                    " TrialName text(50) not null, " & _
                    " AssessmentId long null ) "
            If (createNewTable(strQry, con)) Then
                ' Links AssessmentId to USAAssessmentMaster; the seeded rows use AssessmentId
                ' values 1 to 6.
                Call setRelation("USATrialMaster", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "")

                ' The third argument groups trials: 101 to 104 share 6, PT1 to PT3 (105–107) share
                ' 1, and 108 to 111 take 2, 3, 4 and 5 one each.
                Call addUSATrialMaster(101, "Work Education", 6, con)
                Call addUSATrialMaster(102, "Art Education", 6, con)
                Call addUSATrialMaster(103, "Health & Physical Education", 6, con)
                Call addUSATrialMaster(104, "Discipline", 6, con)
                Call addUSATrialMaster(105, "PT1", 1, con)
                Call addUSATrialMaster(106, "PT2", 1, con)
                Call addUSATrialMaster(107, "PT3", 1, con)
                Call addUSATrialMaster(108, "NBS1", 2, con)
                Call addUSATrialMaster(109, "SEA1", 3, con)
                Call addUSATrialMaster(110, "Half Yearly Exam", 4, con)
                Call addUSATrialMaster(111, "Annual Exam", 5, con)
            End If
        Else
            ' Only this method acts on a table that is already there, and it passes concurrentyear
            ' to modifyUSATrialMaster rather than the con argument.
            Call modifyUSATrialMaster(concurrentyear)
        End If
    End Sub

    ''' <summary>
    ''' Creates USACoursePart, which pairs each of five courses with three parts and a grade type,
    ''' and records an EntryMethod code per pair.
    ''' </summary>
    Private Sub tableUSACoursePart(ByVal con As OleDbConnection)
        If (isTableExists("USACoursePart", con) = False) Then
            strQry = " CREATE TABLE USACoursePart ( " & _
                    " CoursePartId long not null PRIMARY KEY , " & _
                    " CourseId long not null , " & _
                    "PartId long not null , " & _
                    " GradeTypeId long not null , " & _
                    "EntryMethod char(1) not null )"
            If (createNewTable(strQry, con)) Then
                ' Three relations tie CourseId, PartId and GradeTypeId to Courses, USAPartMaster
                ' and USAGradeTypeMaster, in that order.
                Call setRelation("USACoursePart", "Courses", "CourseId", "CourseId", con, "")
                Call setRelation("USACoursePart", "USAPartMaster", "PartId", "PartId", con, "")
                Call setRelation("USACoursePart", "USAGradeTypeMaster", "GradeTypeId", "GradeTypeId", con, "")

                ' courseid4 is reused for each course lookup in turn and overwritten before every
                ' check.
                Dim courseid4 As Long
                ' A result of -1 is treated as "course not found", and that course's three rows
                ' are skipped.
                courseid4 = getCourseId(con, gcnstCourseSix)
                If (courseid4 <> -1) Then
                    ' For each course, part 1 uses the eight-point scale with "M" and parts 2 and
                    ' 3 use a smaller scale with "G".
                    Call addUSACoursePart(con, 101, courseid4, gcnstPart1Id, gcnstEightPointScaleId, "M")
                    Call addUSACoursePart(con, 102, courseid4, gcnstPart2Id, gcnstThreePointScaleId, "G")
                    Call addUSACoursePart(con, 103, courseid4, gcnstPart3Id, gcnstThreePointScaleId, "G")
                End If

                ' CoursePartId values are literals, so a missing course leaves a gap: if course
                ' seven is not found, 104 to 106 stay unused and course eight still gets 107 to
                ' 109.
                courseid4 = getCourseId(con, gcnstCourseSeven)
                If (courseid4 <> -1) Then
                    Call addUSACoursePart(con, 104, courseid4, gcnstPart1Id, gcnstEightPointScaleId, "M")
                    Call addUSACoursePart(con, 105, courseid4, gcnstPart2Id, gcnstThreePointScaleId, "G")
                    Call addUSACoursePart(con, 106, courseid4, gcnstPart3Id, gcnstThreePointScaleId, "G")
                End If

                courseid4 = getCourseId(con, gcnstCourseEight)
                If (courseid4 <> -1) Then
                    Call addUSACoursePart(con, 107, courseid4, gcnstPart1Id, gcnstEightPointScaleId, "M")
                    Call addUSACoursePart(con, 108, courseid4, gcnstPart2Id, gcnstThreePointScaleId, "G")
                    Call addUSACoursePart(con, 109, courseid4, gcnstPart3Id, gcnstThreePointScaleId, "G")
                End If

                ' Courses nine and ten switch parts 2 and 3 from gcnstThreePointScaleId to
                ' gcnstFifthPointScaleId, while part 1 keeps the eight-point scale.
                courseid4 = getCourseId(con, gcnstCourseNine)
                If (courseid4 <> -1) Then
                    Call addUSACoursePart(con, 110, courseid4, gcnstPart1Id, gcnstEightPointScaleId, "M")
                    Call addUSACoursePart(con, 111, courseid4, gcnstPart2Id, gcnstFifthPointScaleId, "G")
                    Call addUSACoursePart(con, 112, courseid4, gcnstPart3Id, gcnstFifthPointScaleId, "G")
                End If

                ' Ids follow 101 + 3 × course position + part position, counting both from zero,
                ' so course ten (position 4) gets 113, 114 and 115.
                courseid4 = getCourseId(con, gcnstCourseTen)
                If (courseid4 <> -1) Then
                    Call addUSACoursePart(con, 113, courseid4, gcnstPart1Id, gcnstEightPointScaleId, "M")
                    Call addUSACoursePart(con, 114, courseid4, gcnstPart2Id, gcnstFifthPointScaleId, "G")
                    Call addUSACoursePart(con, 115, courseid4, gcnstPart3Id, gcnstFifthPointScaleId, "G")
                End If
            End If
        End If
    End Sub
End Class
