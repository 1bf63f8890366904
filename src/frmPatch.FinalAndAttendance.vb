' Applies schema and seed-data changes to each academic year's school database and to the shared
' conReg connection, grouped into methods named by version number. Each version method reads the
' academic years from conReg, newest first, and points the shared concurrentyear connection at
' each year's .mdb file in turn before applying its changes there. The table builders take that
' open connection, skip any table that already exists, and add relations only when the create
' succeeds. All methods share the form-level fields strQry, dt, ht, cmd and concurrentyear, so
' each call overwrites what the one before left in them. When a loop ends, concurrentyear stays
' open on the last file visited, the year with the lowest AcademicYearID.
Option Strict Off
Option Explicit On
Imports eSSOnline
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

#Region "Table Creation"

    ''' <summary>
    ''' USAPeriodicAssessmentFinalMark
    ''' </summary>
    Private Sub tableUSAPeriodicAssessmentFinalMark(ByVal con As OleDb.OleDbConnection)
        ' The existence check turns a repeat call into a no-op for a table already present, and in
        ' that case no relations are added either.
        If Not isTableExists("USAPeriodicAssessmentFinalMark", con) Then
            ' Three mark groups, Total, PT and Internal, each keep a raw mark, a percentage, a
            ' maximum and a grade id. decimal(8,2) allows six digits before the point and two
            ' after, so 999999.99 is the largest value a mark column holds.
            strQry = " CREATE TABLE USAPeriodicAssessmentFinalMark ( " _
                    & " PAFinalMarkId long not null PRIMARY KEY , " _
                    & " PAFinalId long not null , " _
                    & " AdmissionNo long not null , " _
                    & " TotalMark decimal(8,2) null , " _
                    & " TotalMarkInPer decimal(8,2) null , " _
                    & " TotalMaxMark decimal(8,2) null , " _
                    & " TotalGradeId long null ," _
                    & " PTMark decimal(8,2) null ," _
                    & " PTMarkInPer decimal(8,2) null , " _
                    & " PTMaxMark decimal(8,2) null , " _
                    & " PTGradeId long null ," _
                    & " InternalMark decimal(8,2) null , " _
                    & " InternalMarkInPer decimal(8,2) null , " _
                    & " InternalMaxMark decimal(8,2) null , " _
                    & " InternalGradeId long null , " _
                    & " PTInternalGradeId long null , " _
                    & " SeparateGradeId long null ) "

            ' Relations are set only when createNewTable returns True, so a failed create adds no
            ' relations.
            If createNewTable(strQry, con) = True Then
                setRelation("USAPeriodicAssessmentFinalMark", "USAPeriodicAssessmentFinal", "PAFinalId", "PAFinalId", con, "FKUSAPAssFMarkUSAPAssFinalPAFinalId")
                setRelation("USAPeriodicAssessmentFinalMark", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
                ' Each of the five grade columns points at USAGradeMaster.GradeId under its own
                ' constraint name, because several relations between the same pair of tables
                ' cannot share one name.
                setRelation("USAPeriodicAssessmentFinalMark", "USAGradeMaster", "TotalGradeId", "GradeId", con, "FKUSAPAFMUSAGradeMASTGradeId")
                setRelation("USAPeriodicAssessmentFinalMark", "USAGradeMaster", "PTGradeId", "GradeId", con, "FKUSAPAFMUSAGradeMASTPTGradeId")
                setRelation("USAPeriodicAssessmentFinalMark", "USAGradeMaster", "InternalGradeId", "GradeId", con, "FKUSAPAFMUSAGradeMASTInternalGradeId")
                setRelation("USAPeriodicAssessmentFinalMark", "USAGradeMaster", "PTInternalGradeId", "GradeId", con, "FKUSAPAFMUSAGradeMASTPTInternalGradeId")
                setRelation("USAPeriodicAssessmentFinalMark", "USAGradeMaster", "SeparateGradeId", "GradeId", con, "FKUSAPAFMUSAGradeMASTSeparateGradeId")

            End If
        End If
    End Sub

    ''' <summary>
    ''' USAPeriodicAssessmentFinalMarkDet
    ''' </summary>
    Private Sub tableUSAPeriodicAssessmentFinalMarkDet(ByVal con As OleDb.OleDbConnection)
        ' Each detail row stores one assessment's mark, percentage, maximum and grade for the
        ' parent row named by PAFinalMarkId.
        If Not isTableExists("USAPeriodicAssessmentFinalMarkDet", con) Then
            strQry = " CREATE TABLE USAPeriodicAssessmentFinalMarkDet ( " _
                    & " PAFinalMarkDetId long not null PRIMARY KEY , " _
                    & " PAFinalMarkId long not null ," _
                    & " AssessmentId long not null , " _
                    & " Mark decimal(8,2) null , " _
                    & " MarkInPer decimal(8,2) null ," _
                    & " MaxMark decimal(8,2) null ," _
                    & " GradeId	long null )"
            ' The parent link to USAPeriodicAssessmentFinalMark needs that table to exist already,
            ' so it is built first.
            If createNewTable(strQry, con) = True Then
                setRelation("USAPeriodicAssessmentFinalMarkDet", "USAPeriodicAssessmentFinalMark", "PAFinalMarkId", "PAFinalMarkId", con, "USAPAssFMarkDetUSAPAFMarkPAFMarkId")
                setRelation("USAPeriodicAssessmentFinalMarkDet", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "FKUSAPAFMarkDetUSAAssAssId")
                setRelation("USAPeriodicAssessmentFinalMarkDet", "USAGradeMaster", "GradeId", "GradeId", con, "FKUSAPAssFMarkDetUSAGradeGradeId")
            End If
        End If
    End Sub

#End Region

#Region "1.0.10"

    ''' <summary>
    ''' Makes three changes in every year file: a new flag column on USACourseSubjectTrialTool, a
    ''' third term row if missing, and a name for remarks category 1.
    ''' </summary>
    Private Sub version_1_0_10()
        ' Only Description is used to find the file; AcademicYearID sets the order, newest year
        ' first.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            ' ConnectionString cannot be changed on an open OleDbConnection, so the connection
            ' left open by the previous pass is closed first.
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            ' The file path is gDataPath followed by "SCHOOL", the short form getConShort returns
            ' for the year's Description, and ".mdb"; a short form X gives gDataPath &
            ' "SCHOOLX.mdb".
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            ' Adds a nullable one-character ShowToolInReportCard column to
            ' USACourseSubjectTrialTool in each year file.
            createNewField(concurrentyear, "USACourseSubjectTrialTool", "ShowToolInReportCard", "char(1) null", -1)

            strQry = "SELECT * FROM USATermMaster WHERE TermId=" & gcnstTerm3Id

            ' The row is added only when the lookup by gcnstTerm3Id finds none, so running this
            ' again does not add a second third term. The new row gets id 3, name "Term-3" and
            ' order 3, and it is saved with an empty criteria string, unlike the keyed calls
            ' elsewhere in this document.
            If getDataTable(strQry, concurrentyear, Nothing).Rows.Count = 0 Then
                ht = New Hashtable
                ht.Add("TermId", 3)
                ht.Add("TermName", strSQL("Term-3"))
                ht.Add("TermOrder", 3)
                saveRecords("USATermMaster", ht, "", concurrentyear, Nothing)
            End If

            ' The name "Assessment" is saved against CategoryId=1 in each year file with no lookup
            ' first, so every run writes the same value to that key.
            ht = New Hashtable
            ht.Add("CategoryName", strSQL("Assessment"))
            saveRecords("USARemarksCategory", ht, "CategoryId=" & 1, concurrentyear, Nothing)
        Next
    End Sub

#End Region

#Region "1.0.11"

    ''' <summary>
    ''' First moves the registry parameter group from 'USA' to 'RALLEREL', then builds the five
    ''' course-final tables in each year file.
    ''' </summary>
    Private Sub version_1_0_11()
        ' This runs once on conReg before the year loop; a second run finds no 'USA' rows and
        ' changes nothing.
        strQry = "UPDATE Params SET ForWhat='RALLEREL' WHERE ForWhat='USA' "
        ' The command runs straight on conReg, which must already be open, since ExecuteNonQuery
        ' throws on a closed connection.
        cmd = New OleDb.OleDbCommand
        cmd.CommandText = strQry
        cmd.Connection = conReg
        cmd.ExecuteNonQuery()

        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' The order puts each table ahead of the ones that refer to it: Setting before
            ' SettingDet, OverAll before Term, and Term before Assessment, so each new relation's
            ' target is already present.
            tableUSACourseFinalSetting(concurrentyear)
            tableUSACourseFinalSettingDet(concurrentyear)
            tableUSACourseFinalOverAll(concurrentyear)
            tableUSACourseFinalTerm(concurrentyear)
            tableUSACourseFinalAssessment(concurrentyear)

        Next
    End Sub

#End Region

#Region "1.0.13"

    ''' <summary>
    ''' Adds the attendance master and detail tables to each year file.
    ''' </summary>
    Private Sub version_1_0_13()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' The master is built first because the detail table's AttendanceId relation points at
            ' it.
            tableUSAAttendanceMaster(concurrentyear)
            tableUSAAttendanceDet(concurrentyear)
        Next
    End Sub

    ''' <summary>
    ''' One row per course-subject assessment and term. AvgBestSum is a one-character code, and
    ''' AvgBestCount and SumBestCount are Jet short columns, 16-bit integers up to 32767.
    ''' </summary>
    Private Sub tableUSACourseFinalSetting(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USACourseFinalSetting", con) Then
            strQry = " CREATE TABLE USACourseFinalSetting ( " _
                    & " FinalSettingId long not null PRIMARY KEY , " _
                    & " CourseSubjectAssessmentId long not null ," _
                    & " TermId long not null ," _
                    & " AvgBestSum char(1) null," _
                    & " AvgBestCount  short null ," _
                    & " SumBestCount  short null ) "

            If createNewTable(strQry, con) = True Then
                setRelation("USACourseFinalSetting", "USACourseSubjectAssessment", "CourseSubjectAssessmentId", "CourseSubjectAssessmentId", con, "FKUSACouFinalSettingSubAssessCSBAssId")
                setRelation("USACourseFinalSetting", "USATermMaster", "TermId", "TermId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Each row ties one trial from USATrialMaster to a setting, so one setting can list several
    ''' trials.
    ''' </summary>
    Private Sub tableUSACourseFinalSettingDet(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USACourseFinalSettingDet", con) Then
            strQry = " CREATE TABLE USACourseFinalSettingDet ( " _
                    & " FinalSettingDetId long not null PRIMARY KEY , " _
                    & " FinalSettingId long not null ," _
                    & " TrialId long not null ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseFinalSettingDet", "USACourseFinalSetting", "FinalSettingId", "FinalSettingId", con, "")
                setRelation("USACourseFinalSettingDet", "USATrialMaster", "TrialId", "TrialId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' One row per course subject and admission number; USACourseFinalTerm rows hang off its
    ''' FinalId.
    ''' </summary>
    Private Sub tableUSACourseFinalOverAll(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USACourseFinalOverAll", con) Then
            strQry = " CREATE TABLE USACourseFinalOverAll ( " _
                    & " FinalId long not null PRIMARY KEY , " _
                    & " CourseSubjectId long not null ," _
                    & " AdmissionNo long not null ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseFinalOverAll", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USACourseFinalOverAll", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
            End If
        End If
    End Sub

    Private Sub tableUSACourseFinalTerm(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USACourseFinalTerm", con) Then
            ' Internal, Terminal and Term each keep a mark, a maximum, a percentage and a grade
            ' id, and PromotionGradeId adds a fourth grade. All marks use decimal(8,2), with two
            ' decimal places.
            strQry = " CREATE TABLE USACourseFinalTerm ( " _
                    & " FinalTermId long not null PRIMARY KEY , " _
                    & " FinalId long not null ," _
                    & " TermId long not null ," _
                    & " InternalMark decimal(8,2)  null, " _
                    & " InternalMaxMark decimal(8,2)  null, " _
                    & " InternalMarkInPer decimal(8,2)  null, " _
                    & " InternalGradeId long  null, " _
                    & " TerminalMark decimal(8,2)  null, " _
                    & " TerminalMaxMark decimal(8,2)  null, " _
                    & " TerminalMarkInPer decimal(8,2)  null, " _
                    & " TerminalGradeId long  null, " _
                    & " TermMark decimal(8,2)  null, " _
                    & " TermMaxMark decimal(8,2)  null, " _
                    & " TermMarkInPer decimal(8,2)  null, " _
                    & " TermGradeId long  null," _
                    & " PromotionGradeId long  null ) "

            ' The four grade columns each get a separately named relation to
            ' USAGradeMaster.GradeId, while the FinalId and TermId relations pass an empty name.
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseFinalTerm", "USACourseFinalOverAll", "FinalId", "FinalId", con, "")
                setRelation("USACourseFinalTerm", "USATermMaster", "TermId", "TermId", con, "")
                setRelation("USACourseFinalTerm", "USAGradeMaster", "InternalGradeId", "GradeId", con, "FKUSACFTTermMastInternalGradeId")
                setRelation("USACourseFinalTerm", "USAGradeMaster", "TerminalGradeId", "GradeId", con, "FKUSACFTTermMastTerminalGradeId")
                setRelation("USACourseFinalTerm", "USAGradeMaster", "TermGradeId", "GradeId", con, "FKUSACFTTermMastTermGradeId")
                setRelation("USACourseFinalTerm", "USAGradeMaster", "PromotionGradeId", "GradeId", con, "FKUSACFTTermMastPromotionGradeId")
            End If
        End If
    End Sub

    Private Sub tableUSACourseFinalAssessment(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USACourseFinalAssessment", con) Then
            ' MaxMark is required while Mark may be null, so a row can exist before a mark is
            ' entered; Attendance is a single-character code.
            strQry = " CREATE TABLE USACourseFinalAssessment ( " _
                    & " FinalAssessmentId long not null PRIMARY KEY , " _
                    & " FinalTermId long not null ," _
                    & " AssessmentId long not null , " _
                    & " Attendance char(1) null , " _
                    & " Mark decimal(8,2) null ," _
                    & " MaxMark decimal(8,2) not null ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseFinalAssessment", "USACourseFinalTerm", "FinalTermId", "FinalTermId", con, "")
                setRelation("USACourseFinalAssessment", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Table USAAttendanceMaster
    ''' </summary>
    Private Sub tableUSAAttendanceMaster(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USAAttendanceMaster", con) Then
            ' One row per division and term. MaxDays keeps one decimal place, so a half day fits,
            ' for example 182.5.
            strQry = " CREATE TABLE USAAttendanceMaster ( " _
                    & " AttendanceId long not null PRIMARY KEY , " _
                    & " DivisionId long not null ," _
                    & " MaxDays decimal(18,1) not null ," _
                    & " TermId long not null ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USAAttendanceMaster", "Divisions", "DivisionId", "DivisionId", con, "")
                setRelation("USAAttendanceMaster", "USATermMaster", "TermId", "TermId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Table USAAttendanceDet
    ''' </summary>
    Private Sub tableUSAAttendanceDet(ByVal con As OleDb.OleDbConnection)
        If Not isTableExists("USAAttendanceDet", con) Then
            ' NoofDays uses the same one-decimal scale as MaxDays, so 91.5 days of 182.5 can be
            ' stored. AttPercentage keeps two decimals, so a value such as 50.14 fits.
            strQry = " CREATE TABLE USAAttendanceDet ( " _
                    & " AttendanceDetId long not null PRIMARY KEY , " _
                    & " AttendanceId long not null ," _
                    & " AdmissionNo long not null ," _
                    & " NoofDays decimal(18,1) not null," _
                    & " AttPercentage  decimal(18,2) not null )"
            If createNewTable(strQry, con) = True Then
                setRelation("USAAttendanceDet", "USAAttendanceMaster", "AttendanceId", "AttendanceId", con, "")
                setRelation("USAAttendanceDet", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records the running assembly's version in conReg under RALLEREL-VERSION.
    ''' </summary>
    Private Sub updateVersion()
        Dim Ver As System.Version
        Ver = My.Application.Info.Version

        Dim sVersion As String
        sVersion = Ver.Major & "." & Ver.Minor & "." & Ver.Build & "." & Ver.MinorRevision

        Ver = Nothing
        setParams("RALLEREL-VERSION", sVersion, conReg, Nothing)
    End Sub

#End Region

#Region "1.0.21"
    ''' <summary>
    ''' Sets short names for six assessment rows and the name of one subject row in each year file,
    ''' each keyed by a gcnst constant.
    ''' </summary>
    Private Sub version_1_0_21()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            'Assessment
            ht = New Hashtable
            ' A fresh Hashtable for each call means only the one column named is passed for that
            ' row.
            ht.Add("AssessmentShort", strSQL("PT"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstPeriodicalTestId, concurrentyear, Nothing)

            ht = New Hashtable
            ht.Add("AssessmentShort", strSQL("NBS"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstNoteBookSubmissionId, concurrentyear, Nothing)

            ht = New Hashtable
            ht.Add("AssessmentShort", strSQL("SEA"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstSubjectEnrichmentActivityId, concurrentyear, Nothing)

            ht = New Hashtable
            ht.Add("AssessmentShort", strSQL("Half Yearly"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstHalfYearlyExamId, concurrentyear, Nothing)

            ht = New Hashtable
            ht.Add("AssessmentShort", strSQL("Annual"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstAnnualExamId, concurrentyear, Nothing)

            ht = New Hashtable
            ht.Add("AssessmentShort", strSQL("CS"))
            saveRecords("USAAssessmentMaster", ht, "AssessmentId=" & gcnstCoScholasticId, concurrentyear, Nothing)

            ht = New Hashtable
            ' The ampersand is part of the stored name, not a concatenation.
            ht.Add("SubjectName", strSQL("Health & Physical Education"))
            saveRecords("USASubjectMaster", ht, "SubjectId=" & gcnstHealthAndPhysicalEducationId, concurrentyear, Nothing)
        Next

    End Sub
#End Region

#Region "1.0.30"
    ''' <summary>
    ''' Touches only conReg; no year file is opened, and the parameter starts with the value "100".
    ''' </summary>
    Private Sub version_1_0_30()
        ' Uses the group name "RALLEREL" that version_1_0_11 set in place of "USA".
        parameterNewEntry("UASASSESSMENTCONVERTIONMARK", "100", "Rank Calculation", "P", "RALLEREL", conReg)
    End Sub
#End Region

#Region "1.0.40"
    ''' <summary>
    ''' Adds non-unique indexes on the foreign-key columns of the USA tables in each year file, and
    ''' one unique index.
    ''' </summary>
    Private Sub version_1_0_40()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            ' Several of these tables are built by version_1_0_11 and version_1_0_13, so those
            ' must already have run on a file for the indexes to have a table to go on.
            createIndex("USAAttendanceMaster", "DivisionId", concurrentyear, "")
            createIndex("USAAttendanceMaster", "TermId", concurrentyear, "")
            createIndex("USAAttendanceDet", "AttendanceId", concurrentyear, "")
            createIndex("USAAttendanceDet", "AdmissionNo", concurrentyear, "")

            createIndex("USACourseFinalOverAll", "CourseSubjectId", concurrentyear, "")
            createIndex("USACourseFinalOverAll", "AdmissionNo", concurrentyear, "")

            createIndex("USACourseFinalTerm", "FinalId", concurrentyear, "")
            createIndex("USACourseFinalTerm", "TermId", concurrentyear, "")
            createIndex("USACourseFinalAssessment", "FinalTermId", concurrentyear, "")
            createIndex("USACourseFinalAssessment", "AssessmentId", concurrentyear, "")
            createIndex("USACourseFinalSetting", "CourseSubjectAssessmentId", concurrentyear, "")
            createIndex("USACourseFinalSetting", "TermId", concurrentyear, "")
            createIndex("USACourseFinalSettingDet", "FinalSettingId", concurrentyear, "")
            createIndex("USACourseFinalSettingDet", "TrialId", concurrentyear, "")
            createIndex("USACoursePart", "CourseId", concurrentyear, "")
            createIndex("USACoursePart", "PartId", concurrentyear, "")
            createIndex("USACoursePart", "GradeTypeId", concurrentyear, "")
            createIndex("USACourseSubject", "CoursePartId", concurrentyear, "")
            createIndex("USACourseSubject", "SubjectId", concurrentyear, "")
            createIndex("USACourseSubjectAssessment", "CourseSubjectId", concurrentyear, "")
            createIndex("USACourseSubjectAssessment", "AssessmentId", concurrentyear, "")
            createIndex("USACourseSubjectTrial", "CourseSubjectAssessmentId", concurrentyear, "")
            createIndex("USACourseSubjectTrial", "TermId", concurrentyear, "")
            createIndex("USACourseSubjectTrial", "TrialId", concurrentyear, "")
            createIndex("USACourseSubjectTrialTool", "CourseSubjectTrialId", concurrentyear, "")
            createIndex("USACourseSubjectTrialTool", "ToolId", concurrentyear, "")
            createIndex("USACourseSubjectToolCriteria", "CourseSubjectTrialToolId", concurrentyear, "")
            createIndex("USACourseSubjectToolCriteria", "CriteriaId", concurrentyear, "")
            createIndex("USACoursePeriodicAssessment", "CourseId", concurrentyear, "")
            createIndex("USACoursePeriodicAssessment", "TermId", concurrentyear, "")
            createIndex("USACoursePeriodicAssessment", "PeriodicAssessmentId", concurrentyear, "")
            createIndex("USACoursePeriodicAssessmentDet", "CoursePeriodicId", concurrentyear, "")
            createIndex("USACoursePeriodicAssessmentDet", "TrialId", concurrentyear, "")
            createIndex("USAGradeMaster", "GradeTypeId", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinal", "CourseSubjectId", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinal", "TermId", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinal", "PeriodicAssessmentId", concurrentyear, "")
            ' USAPeriodicAssessmentFinalMark and its detail table come from the builders at the
            ' top of this document; their key columns are indexed here like the rest.
            createIndex("USAPeriodicAssessmentFinalMark", "PAFinalId", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinalMark", "AdmissionNo", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinalMarkDet", "PAFinalMarkId", concurrentyear, "")
            createIndex("USAPeriodicAssessmentFinalMarkDet", "AssessmentId", concurrentyear, "")

            createIndex("USAStudentOptions", "AdmissionNo", concurrentyear, "")
            createIndex("USAStudentOptions", "CourseSubjectId", concurrentyear, "")
            createIndex("USATrialMarkEntry", "CourseSubjectTrialId", concurrentyear, "")
            createIndex("USATrialMarkEntry", "TermId", concurrentyear, "")
            createIndex("USATrialEntryBy", "DivisionId", concurrentyear, "")
            createIndex("USATrialEntryBy", "StaffId", concurrentyear, "")
            ' A unique index over TrialEntryId and AdmissionNo rejects a second row for the same
            ' student in the same trial entry. Rows that already repeat that pair would keep the
            ' index from being built.
            createUniqueIndex("USATrialMarkEntryDet", concurrentyear, "TrialEntryId", "AdmissionNo")
            createIndex("USAToolMarkEntryDet", "TrialEntryDetId", concurrentyear, "")
            createIndex("USAToolMarkEntryDet", "CourseSubjectTrialToolId", concurrentyear, "")
            createIndex("USACriteriaMarkEntryDet", "ToolEntryDetId", concurrentyear, "")
            createIndex("USACriteriaMarkEntryDet", "CourseSubjectToolCriteriaId", concurrentyear, "")
            createIndex("USATrialRemarksEntry", "AdmissionNo", concurrentyear, "")
            createIndex("USATrialRemarksEntry", "CategoryId", concurrentyear, "")
            createIndex("USATrialRemarksEntryDet", "RemarksEntryId", concurrentyear, "")
            ' USAUserPower gets indexes on UserId, CourseSubjectId and DivisionId, while
            ' USAUserPowerFinal gets only the last two.
            createIndex("USAUserPower", "UserId", concurrentyear, "")
            createIndex("USAUserPower", "CourseSubjectId", concurrentyear, "")
            createIndex("USAUserPower", "DivisionId", concurrentyear, "")
            createIndex("USAUserPowerFinal", "CourseSubjectId", concurrentyear, "")
            createIndex("USAUserPowerFinal", "DivisionId", concurrentyear, "")
        Next
    End Sub
#End Region

#Region "1.0.45"
    ''' <summary>
    ''' Creates the USAUploadMark table in each year file, then runs a second pass over all years to
    ''' index it.
    ''' </summary>
    Private Sub version_1_0_45()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            If Not isTableExists("USAUploadMark", concurrentyear) Then
                ' SubjectId is the only nullable key column, so an upload row can name a course
                ' subject without a subject. UploadStatus is a required one-character code.
                strQry = " CREATE TABLE USAUploadMark ( " _
                        & " UploadId  long not null PRIMARY KEY , " _
                        & " DivisionId long not null ," _
                        & " CourseSubjectId long not null , " _
                        & " SubjectId long null , " _
                        & " TermId long not null ," _
                        & " TrialId long not null , " _
                        & " UploadStatus char(1) not null)"
                ' Five relations tie the new table to Divisions, USACourseSubject,
                ' USASubjectMaster, USATermMaster and USATrialMaster, all referred to by the same
                ' column names.
                If createNewTable(strQry, concurrentyear) = True Then
                    setRelation("USAUploadMark", "Divisions", "DivisionId", "DivisionId", concurrentyear, "")
                    setRelation("USAUploadMark", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", concurrentyear, "")
                    setRelation("USAUploadMark", "USASubjectMaster", "SubjectId", "SubjectId", concurrentyear, "")
                    setRelation("USAUploadMark", "USATermMaster", "TermId", "TermId", concurrentyear, "")
                    setRelation("USAUploadMark", "USATrialMaster", "TrialId", "TrialId", concurrentyear, "")
                End If
            End If
        Next

        ' This call comes after the loop, not inside it, because createIndexMarkEntryUpload
        ' reloads dt and re-points concurrentyear, which would replace the rows the loop is
        ' walking.
        createIndexMarkEntryUpload()

    End Sub

    ''' <summary>
    ''' Opens every year file a second time and indexes DivisionId, CourseSubjectId and TermId of
    ''' USAUploadMark; SubjectId and TrialId get no index here.
    ''' </summary>
    Private Sub createIndexMarkEntryUpload()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For iCount1 As Integer = 0 To dt.Rows.Count - 1
            If Not concurrentyear Is Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            ' The path follows the same pattern as the other loops, so the same year files are
            ' reached.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(iCount1)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            createIndex("USAUploadMark", "DivisionId", concurrentyear, "")
            createIndex("USAUploadMark", "CourseSubjectId", concurrentyear, "")
            createIndex("USAUploadMark", "TermId", concurrentyear, "")
        Next

    End Sub


#End Region

End Class
