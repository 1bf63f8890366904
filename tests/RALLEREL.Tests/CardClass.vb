Imports RALLEREL

''' <summary>
''' The class the report-card tests (TermReportCardAdvancedTests, FinalAndCBSEReportCardsTests) print cards for, as their own
''' input: course 901 with division 901 and two students, Part-1 subjects "Test Subject" and "Maths"
''' graded on scale 901 (A 50-100, B 0-49), each with the Half Yearly Exam of Term-1 (maximum 80),
''' the course's promotion setting and, when asked, the termly conversion of the marks
''' (USACourseFinalOverAll / Term / Assessment, as frmFinalAssessment writes them) and attendance.
''' </summary>
Public Module CardClass
    ''' <summary>
    ''' Public so the card tests can pick the same course and division that the rows below are filed
    ''' under.
    ''' </summary>
    Public Const CourseId As Integer = 901, DivisionId As Integer = 901

    ''' <summary>Mark out of 80, its percentage of each student (1001 Anu, 1002 Binu) in each subject (901, 902).</summary>
    Private ReadOnly Marks(,) As Object = {{1001, 901, 60, 75, 9011}, {1001, 902, 36, 45, 9012},
                                          {1002, 901, 40, 50, 9011}, {1002, 902, 20, 25, 9012}}

    ''' <summary>
    ''' Inserts parents before the rows that point at them. With withMarks False it stops after the
    ''' settings, so no USACourseFinal* or attendance rows exist and the card has no converted marks
    ''' to show.
    ''' </summary>
    Public Sub Make(ByVal withMarks As Boolean)
        Exec("INSERT INTO Sections (SectionID, Description, SlOrder) VALUES (?,?,?)", 1, "Primary", 1)
        Exec("INSERT INTO Courses (CourseID, Description, ConfirmCourse, CourseOrder, SectionID) VALUES (?,?,?,?,?)", CourseId, "IX", "IX", 1, 1)
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description, SlOrder, ClassTeacher) VALUES (?,?,?,?,?)", DivisionId, CourseId, "IX A", 1, "Asha")
        Exec("INSERT INTO Relations (RelationID, Description) VALUES (?,?)", 1, "Father")
        ' Each array holds admission number, name, class number and gender. The actual admission
        ' number is that number with an "A" prefix, e.g. A1001.
        For Each s In {New Object() {1001, "Anu", 1, "F"}, New Object() {1002, "Binu", 2, "M"}}
            Exec("INSERT INTO Students (AdmissionNo, AdmissionNoActual, Name, ClassNo, CourseID, DivisionID, Gender, GName, GRelationID, TerminationStatus) VALUES (?,?,?,?,?,?,?,?,?,?)",
                 s(0), "A" & s(0), s(1), s(2), CourseId, DivisionId, s(3), "Babu", 1, False)
            ' The register row goes straight through conReg rather than Exec, with the admission
            ' number joined into the SQL. It is an integer from the array above and the birth date
            ' is a fixed text literal, so nothing needs quoting.
            Dim cmd = conReg.CreateCommand()
            cmd.CommandText = "INSERT INTO studentRegister (AdmissionNo, MotherName, FatherName, DOB) VALUES (" & s(0) & ", 'Mary', 'Babu', '2010-06-01 00:00:00')"
            cmd.ExecuteNonQuery()
        Next
        Exec("INSERT INTO USAGradeTypeMaster (GradeTypeId, GradeTypeName) VALUES (?,?)", 901, "Test Scale")
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9011, 1, "A", 901, 2, 50, 100)
        Exec("INSERT INTO USAGradeMaster (GradeId, GradeSlNo, GradeName, GradeTypeId, GradePoint, MinPercentage, MaxPercentage) VALUES (?,?,?,?,?,?,?)", 9012, 2, "B", 901, 1, 0, 49)
        ' Part 1 of the course is graded on scale 901 with entry method "M". Every course subject
        ' below points at this part row 901.
        Exec("INSERT INTO USACoursePart (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) VALUES (?,?,?,?,?)", 901, CourseId, CInt(gcnstPart1Id), 901, "M")
        Exec("INSERT INTO USACoursePromotionSetting (PromotionSettingId, CourseId, PromotionMethod) VALUES (?,?,?)", 901, CourseId, CInt(genumPromotionMethod.proMtOverAll))
        ' Each subject's id also serves as its course subject, assessment, trial and final-setting
        ' id, so all of Maths' rows are 902.
        For Each sub1 In {New Object() {901, "Test Subject", "TST"}, New Object() {902, "Maths", "MAT"}}
            Dim id As Integer = sub1(0)
            Exec("INSERT INTO USASubjectMaster (SubjectId, SubjectName, ShortName, SubjectStatus) VALUES (?,?,?,?)", id, sub1(1), sub1(2), "N")
            ' SlOrder id - 900 puts Test Subject first (1) and Maths second (2).
            Exec("INSERT INTO USACourseSubject (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) VALUES (?,?,?,?,?)", id, 901, id, id - 900, "Y")
            Exec("INSERT INTO USACourseSubjectAssessment (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, ConsiderPromotion) VALUES (?,?,?,?,?,?)", id, id, 4, 100, 1, "Y")
            ' Trial 110 of assessment 4 in Term-1 is marked out of 80, the maximum the Marks
            ' table's percentages are taken against.
            Exec("INSERT INTO USACourseSubjectTrial (CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) VALUES (?,?,?,?,?,?)", id, id, CInt(gcnstTerm1Id), 110, 1, 80)
            Exec("INSERT INTO USACourseFinalSetting (FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount, SumBestCount) VALUES (?,?,?,?,?,?)", id, id, CInt(gcnstTerm1Id), "A", 1, 1)
        Next
        ' Attendance is written after the marks loop, so a run without marks has no attendance
        ' either.
        If Not withMarks Then Exit Sub
        For i As Integer = 0 To Marks.GetLength(0) - 1
            ' FinalIds run from 900 to 903, one per Marks row. The same id is reused as
            ' FinalTermId and FinalAssessmentId, which chains overall, term and assessment rows by
            ' equal keys.
            Dim finalId As Integer = 900 + i
            Exec("INSERT INTO USACourseFinalOverAll (FinalId, CourseSubjectId, AdmissionNo) VALUES (?,?,?)", finalId, Marks(i, 1), Marks(i, 0))
            ' Terminal and term columns get the same raw mark, percentage and grade. E.g. Anu in
            ' Test Subject has 60 of 80 = 75 %, inside A's 50-100, so grade 9011; Binu in Maths
            ' has 20 of 80 = 25 %, so grade B 9012.
            Exec("INSERT INTO USACourseFinalTerm (FinalTermId, FinalId, TermId, TerminalMark, TerminalMaxMark, TerminalMarkInPer, TermMark, TermMaxMark, TermMarkInPer, TermGradeId, PromotionGradeId) VALUES (?,?,?,?,?,?,?,?,?,?,?)",
                 finalId, finalId, CInt(gcnstTerm1Id), Marks(i, 2), 80, Marks(i, 3), Marks(i, 2), 80, Marks(i, 3), Marks(i, 4), Marks(i, 4))
            Exec("INSERT INTO USACourseFinalAssessment (FinalAssessmentId, FinalTermId, AssessmentId, Mark, MaxMark, AssessmentGradeId) VALUES (?,?,?,?,?,?)", finalId, finalId, 4, Marks(i, 2), 80, Marks(i, 4))
        Next
        ' Term-1 has 50 days: Anu's 40 days give 80 % and Binu's 45 give 90 %.
        Exec("INSERT INTO USAAttendanceMaster (AttendanceId, DivisionId, MaxDays, TermId) VALUES (?,?,?,?)", 901, DivisionId, 50, CInt(gcnstTerm1Id))
        Exec("INSERT INTO USAAttendanceDet (AttendanceDetId, AttendanceId, AdmissionNo, NoofDays, AttPercentage) VALUES (?,?,?,?,?)", 901, 901, 1001, 40, 80)
        Exec("INSERT INTO USAAttendanceDet (AttendanceDetId, AttendanceId, AdmissionNo, NoofDays, AttPercentage) VALUES (?,?,?,?,?)", 902, 901, 1002, 45, 90)
    End Sub

    ''' <summary>Picks the item of id as the user does (the list's ids are whatever type the fill query gives).</summary>
    Public Sub Choose(ByVal f As Form, ByVal cbo As ComboBox, ByVal id As Long)
        ' Focus moves to the combo first, as with a real pick, before the index changes.
        f.ActiveControl = cbo
        ' Items are matched by the first column of each DataRowView converted to Long, so an
        ' Integer, Short or Decimal id compares alike. First throws InvalidOperationException when
        ' no item has the id.
        cbo.SelectedIndex = Enumerable.Range(0, cbo.Items.Count).First(Function(i) CLng(CType(cbo.Items(i), DataRowView)(0)) = id)
    End Sub

    ''' <summary>The text of every filled cell of a saved workbook, read back with the Excel stand-in.</summary>
    Public Function ReadBack(ByVal fileName As String) As List(Of String)
        Dim texts As New List(Of String)
        Dim app As New Microsoft.Office.Interop.Excel.Application
        Dim book = app.Workbooks.Open(fileName)
        ' Every worksheet is scanned over the fixed block of rows 1-80 and columns 1-40, in sheet,
        ' row, column order. Text outside that block is not returned.
        For s As Integer = 1 To book.Worksheets.Count
            Dim sheet = book.Worksheets(s)
            For r As Integer = 1 To 80
                For c As Integer = 1 To 40
                    ' Text is the cell's displayed string, so numbers come back formatted as
                    ' shown.
                    Dim t As String = CStr(sheet.Cells(r, c).Text)
                    If t <> "" Then texts.Add(t)
                Next
            Next
        Next
        ' Closed without saving, so reading back leaves the file as the program wrote it.
        book.Close(False)
        Return texts
    End Function
End Module
