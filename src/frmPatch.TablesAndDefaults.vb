' Builds the schema for the marks, tool, criteria, remarks and user-power tables in an OLE DB
' database, seeds a few fixed rows, and runs a one-time settings reset for the 2018-2019 year.
' Each table method first checks that the table is absent, runs a CREATE TABLE, and adds relations
' only when creation succeeds, so calling it again does nothing. The insert helpers put together
' INSERT text from strCSV and strSQL and run it through the form's shared cmd, which they rebind
' to the given connection. SpecialPatch1819 drives the reset: inside one transaction on conSchool
' it calls CreateTables, insertValuesToTables, DeleteSettings and ResetSettings, commits, and then
' marks a Params flag on conReg so later runs skip it. The form-level fields strQry, cmd and ht
' are shared by every method and overwritten on each call.
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form


#Region "Creating table and Initial values"

    ''' <summary>
    ''' Stores which tools make up a course-subject trial, with each tool's MaxMark and its
    ''' ToolOrder. Its relations point at USACourseSubjectTrial and USAToolMaster, so both of those
    ''' tables need to exist before this runs.
    ''' </summary>
    Private Sub tableUSACourseSubjectTrialTool(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USACourseSubjectTrialTool", con) = False Then
            strQry = " CREATE TABLE USACourseSubjectTrialTool" &
                    " (" &
                    "  CourseSubjectTrialToolId long not null PRIMARY KEY ," &
                    "  CourseSubjectTrialId long not null ," &
                    " ToolId long not null ," &
                    "  MaxMark short not null ," &
                    " ToolOrder short not null" &
                    " ) "
            ' The relations are added only when createNewTable reports True, so a failed CREATE
            ' leaves the table absent and adds no relations.
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseSubjectTrialTool", "USACourseSubjectTrial", "CourseSubjectTrialId", "CourseSubjectTrialId", con, "FKUSACSTralToolCSTrailCSTrialId")
                setRelation("USACourseSubjectTrialTool", "USAToolMaster", "ToolId", "ToolId", con, "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Sits one level below USACourseSubjectTrialTool: each row ties a criterion from
    ''' USACriteriaMaster to one trial-tool row, with its own MaxMark and CriteriaOrder. It must
    ''' therefore be created after tableUSACourseSubjectTrialTool has run.
    ''' </summary>
    Private Sub tableUSACourseSubjectToolCriteria(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USACourseSubjectToolCriteria", con) = False Then
            strQry = " CREATE TABLE USACourseSubjectToolCriteria" &
                        " (" &
                        "  CourseSubjectToolCriteriaId long not null PRIMARY KEY ," &
                        "  CourseSubjectTrialToolId long not null ," &
                        " CriteriaId long not null ," &
                        "  MaxMark short not null ," &
                        " CriteriaOrder short not null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USACourseSubjectToolCriteria", "USACourseSubjectTrialTool", "CourseSubjectTrialToolId", "CourseSubjectTrialToolId", con, "FKUSACSTCriteriaCSTToolCSTToolId")
                setRelation("USACourseSubjectToolCriteria", "USACriteriaMaster", "CriteriaId", "CriteriaId", con, "FKUSACSTCriteriaCritMasterCrtId")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Records a student's chosen subject for one course subject, with one row per AdmissionNo,
    ''' CourseSubjectId and SubjectId. All three columns are NOT NULL and each one gets a relation
    ''' to its master table.
    ''' </summary>
    Private Sub tableUSAStudentOptions(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USAStudentOptions", con) = False Then
            strQry = " CREATE TABLE USAStudentOptions" &
                        " (" &
                        "  OptionId long not null PRIMARY KEY ," &
                        "  AdmissionNo long not null ," &
                        " CourseSubjectId long not null ," &
                        "  SubjectId long not null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USAStudentOptions", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
                setRelation("USAStudentOptions", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USAStudentOptions", "USASubjectMaster", "SubjectId", "SubjectId", con, "")
            End If

        End If
    End Sub

    ''' <summary>
    ''' Header of a trial mark entry. It fixes the course-subject trial, the course subject and the
    ''' term, and USATrialEntryBy and USATrialMarkEntryDet both hang off its TrialEntryId.
    ''' </summary>
    Private Sub tableUSATrialMarkEntry(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USATrialMarkEntry", con) = False Then
            strQry = " CREATE TABLE USATrialMarkEntry" &
                        " (" &
                        "  TrialEntryId long not null PRIMARY KEY ," &
                        "  CourseSubjectTrialId long not null ," &
                        " CourseSubjectId long not null ," &
                        "  TermId long not null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USATrialMarkEntry", "USACourseSubjectTrial", "CourseSubjectTrialId", "CourseSubjectTrialId", con, "")
                setRelation("USATrialMarkEntry", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USATrialMarkEntry", "USATermMaster", "TermId", "TermId", con, "")
            End If


        End If
    End Sub
    ''' <summary>
    ''' Logs who made a trial mark entry and for which division. StaffId and SubjectId are the only
    ''' nullable columns, so an entry can be saved without them, while UserId and EntryDate are
    ''' always required.
    ''' </summary>
    Private Sub tableUSATrialEntryBy(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USATrialEntryBy", con) = False Then
            strQry = " CREATE TABLE USATrialEntryBy" &
                         " (" &
                         "  TrialEntryById long not null PRIMARY KEY ," &
                         "  TrialEntryId long not null ," &
                         " DivisionId long not null ," &
                         "  StaffId long  null ," &
                         " UserId long not null ," &
                         "  EntryDate date not null ," &
                         " SubjectId long  null" &
                         " )"
            ' Relations are set even on the nullable StaffId and SubjectId columns. UserId has no
            ' relation set here.
            If createNewTable(strQry, con) = True Then
                setRelation("USATrialEntryBy", "USATrialMarkEntry", "TrialEntryId", "TrialEntryId", con, "")
                setRelation("USATrialEntryBy", "Divisions", "DivisionId", "DivisionId", con, "")
                setRelation("USATrialEntryBy", "StaffsRel", "StaffId", "StaffId", con, "")
                setRelation("USATrialEntryBy", "USASubjectMaster", "SubjectId", "SubjectId", con, "")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Holds one student's result for a trial entry. Mark, MarkInPer and GradeId may each be null,
    ''' so a row can carry a mark, a grade or neither. Attendance is a required single character.
    ''' </summary>
    Private Sub tableUSATrialMarkEntryDet(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USATrialMarkEntryDet", con) = False Then
            strQry = " CREATE TABLE USATrialMarkEntryDet" &
                        " (" &
                        "  TrialEntryDetId long not null PRIMARY KEY ," &
                        "  TrialEntryId long not null ," &
                        " AdmissionNo long not null ," &
                        "  Mark decimal(8,2)  null ," &
                        " MarkInPer decimal(8,2) null ," &
                        "  GradeId long null ," &
                        " Attendance char(1) not null ," &
                        " Description text(255) null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USATrialMarkEntryDet", "USATrialMarkEntry", "TrialEntryId", "TrialEntryId", con, "")
                setRelation("USATrialMarkEntryDet", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
                setRelation("USATrialMarkEntryDet", "USAGradeMaster", "GradeId", "GradeId", con, "")
            End If
        End If
    End Sub


    ''' <summary>
    ''' Holds the per-tool breakdown under a student's trial row (TrialEntryDetId). It links to the
    ''' configured trial tool, so tool marks follow the same chain as USACourseSubjectTrialTool.
    ''' </summary>
    Private Sub tableUSAToolMarkEntryDet(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USAToolMarkEntryDet", con) = False Then
            strQry = " CREATE TABLE USAToolMarkEntryDet" &
                        " (" &
                        "  ToolEntryDetId long not null PRIMARY KEY ," &
                        "  TrialEntryDetId long not null ," &
                        " CourseSubjectTrialToolId long not null ," &
                        "  Mark decimal(8,2)  null ," &
                        " MarkInPer decimal(8,2) null ," &
                        "  GradeId long null ," &
                        " Description text(255) null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USAToolMarkEntryDet", "USATrialMarkEntryDet", "TrialEntryDetId", "TrialEntryDetId", con, "")
                setRelation("USAToolMarkEntryDet", "USACourseSubjectTrialTool", "CourseSubjectTrialToolId", "CourseSubjectTrialToolId", con, "FKUSAToolMarkEntryDetUSACourSubTrialToolCourSubTrialToolId")
                setRelation("USAToolMarkEntryDet", "USAGradeMaster", "GradeId", "GradeId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Holds the per-criterion breakdown under a tool mark row. Together with the two tables above
    ''' it completes the chain trial entry, then student trial detail, then tool detail, then
    ''' criteria detail, and it needs USAToolMarkEntryDet and USACourseSubjectToolCriteria to exist
    ''' first.
    ''' </summary>
    Private Sub tableUSACriteriaMarkEntryDet(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USACriteriaMarkEntryDet", con) = False Then
            strQry = " CREATE TABLE USACriteriaMarkEntryDet" &
                        " (" &
                        "  CriteriaEntryDetId long not null PRIMARY KEY ," &
                        "  ToolEntryDetId long not null ," &
                        " CourseSubjectToolCriteriaId long not null ," &
                        "  Mark decimal(8,2)  null ," &
                        " MarkInPer decimal(8,2) null ," &
                        "  GradeId long null ," &
                        " Description text(255) null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USACriteriaMarkEntryDet", "USAToolMarkEntryDet", "ToolEntryDetId", "ToolEntryDetId", con, "")
                setRelation("USACriteriaMarkEntryDet", "USACourseSubjectToolCriteria", "CourseSubjectToolCriteriaId", "CourseSubjectToolCriteriaId", con, "FKUSACriMarkEntryDetUSACourSubToolCriCourseSubToolCriId")
                setRelation("USACriteriaMarkEntryDet", "USAGradeMaster", "GradeId", "GradeId", con, "")
            End If
        End If
    End Sub
    'power
    Private Sub tableUSAUserPower(ByVal con As OleDb.OleDbConnection)
        ' Stores which course subject and division a user may enter marks for. Only
        ' CourseSubjectId and DivisionId get relations; UserId has none here.
        If isTableExists("USAUserPower", con) = False Then
            strQry = " CREATE TABLE USAUserPower" &
                        " (" &
                        "  PowerId long not null PRIMARY KEY ," &
                        "  UserId long not null ," &
                        " CourseSubjectId long not null ," &
                        " DivisionId long not null" &
                        " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USAUserPower", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USAUserPower", "Divisions", "DivisionId", "DivisionId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Stores a Finalised flag per course subject, division and course-subject trial. Finalised is
    ''' a required single character.
    ''' </summary>
    Private Sub tableUSAUserPowerFinal(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USAUserPowerFinal", con) = False Then
            strQry = " CREATE TABLE USAUserPowerFinal" &
                       " (" &
                       "  FinalId long not null PRIMARY KEY ," &
                       "  CourseSubjectId long not null ," &
                       " DivisionId long not null ," &
                       " CourseSubjectTrialId long not null ," &
                       "  Finalised char(1) not null" &
                       " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USAUserPowerFinal", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USAUserPowerFinal", "Divisions", "DivisionId", "DivisionId", con, "")
                setRelation("USAUserPowerFinal", "USACourseSubjectTrial", "CourseSubjectTrialId", "CourseSubjectTrialId", con, "FKUSAUserPowerFinalCSTrailCSTrialId")
            End If
        End If
    End Sub
    'remark
    Private Sub tableUSARemarksCategory(ByVal con As OleDb.OleDbConnection)
        ' Creates the remark categories and seeds ids 1 to 4, but only when the table is newly
        ' created. The UPDATE after the If block runs on every call, whether or not the table
        ' already existed.
        If isTableExists("USARemarksCategory", con) = False Then
            strQry = " CREATE TABLE USARemarksCategory" &
                            " (" &
                            "  CategoryId long not null PRIMARY KEY ," &
                            "  CategoryName text(30) not null" &
                            " ) "
            If createNewTable(strQry, con) = True Then
                ' A fresh Hashtable is needed for each record, because Hashtable.Add throws when a
                ' key such as "CategoryId" is added twice to the same table.
                ht = New Hashtable
                ht.Add("CategoryId", 1)
                ht.Add("CategoryName", strSQL("Trial"))
                saveRecords("USARemarksCategory", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("CategoryId", 2)
                ht.Add("CategoryName", strSQL("Periodi Assessment"))
                saveRecords("USARemarksCategory", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("CategoryId", 3)
                ht.Add("CategoryName", strSQL("Term"))
                saveRecords("USARemarksCategory", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("CategoryId", 4)
                ht.Add("CategoryName", strSQL("Final"))
                saveRecords("USARemarksCategory", ht, "", concurrentyear, Nothing)
            End If
        End If
        'spell mistake
        strQry = "UPDATE USARemarksCategory SET CategoryName=" & strSQL("Periodic Assessment") & _
               " WHERE CategoryId=" & 2
        ' This UPDATE runs on every call and sets category 2's name to the same value each time,
        ' so repeating it is harmless. It is not guarded by error handling, so the table has to
        ' exist by this point, which the block above ensures.
        cmd = New OleDb.OleDbCommand
        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Stores remark texts of up to 100 characters, each tied to a category in USARemarksCategory.
    ''' It therefore belongs after tableUSARemarksCategory in any call sequence.
    ''' </summary>
    Private Sub tableUSARemarks(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USARemarks", con) = False Then
            strQry = " CREATE TABLE USARemarks" &
                           " (" &
                           "  RemarksId long not null PRIMARY KEY ," &
                           "  Remarks text(100) not null ," &
                           "  CategoryId long not null" &
                           " )"
            If createNewTable(strQry, con) = True Then
                setRelation("USARemarks", "USARemarksCategory", "CategoryId", "CategoryId", con, "")

            End If
        End If
    End Sub
    ''' <summary>
    ''' Holds one memo of remarks per student and trial. Its relation targets USATrialMaster rather
    ''' than USACourseSubjectTrial.
    ''' </summary>
    Private Sub tableUSATrialRemarksEntry(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USATrialRemarksEntry", con) = False Then
            strQry = " CREATE TABLE USATrialRemarksEntry" &
                                " (" &
                                "  RemarksEntryId long not null PRIMARY KEY ," &
                                "  AdmissionNo long not null ," &
                                " TrialId long not null ," &
                                " TrialRemarks memo not null" &
                                " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USATrialRemarksEntry", "StudentsUSA", "AdmissionNo", "AdmissionNo", con, "")
                setRelation("USATrialRemarksEntry", "USATrialMaster", "TrialId", "TrialId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Lists the chosen remarks under one remarks entry, ordered by SlOrder. The SlOrder column
    ''' name is separated from its type by a tab instead of a space.
    ''' </summary>
    Private Sub tableUSATrialRemarksEntryDet(ByVal con As OleDb.OleDbConnection)
        If isTableExists("USATrialRemarksEntryDet", con) = False Then
            strQry = " CREATE TABLE USATrialRemarksEntryDet" &
                            " (" &
                            "  RemarksEntryDetId long not null PRIMARY KEY ," &
                            "  RemarksEntryId long not null ," &
                            " RemarksId long not null ," &
                            " SlOrder" & vbTab & "short not null" &
                            " ) "
            If createNewTable(strQry, con) = True Then
                setRelation("USATrialRemarksEntryDet", "USATrialRemarksEntry", "RemarksEntryId", "RemarksEntryId", con, "")
                setRelation("USATrialRemarksEntryDet", "USARemarks", "RemarksId", "RemarksId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a nullable AssessmentId to USATrialMaster and backfills it, but only when
    ''' createNewField returns True. Once the column exists, later calls skip the relation and the
    ''' updates.
    ''' </summary>
    Private Sub modifyUSATrialMaster(ByVal con As OleDb.OleDbConnection)
        Dim result As Boolean = False
        result = createNewField(con, "USATrialMaster", "AssessmentId", "long null", -1)
        If result Then
            setRelation("USATrialMaster", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "")
            ' Backfill map: trials 101 to 104 get assessment 6, trials 105 to 107 get 1, and
            ' trials 108, 109, 110 and 111 get 2, 3, 4 and 5. Any other TrialId keeps a null
            ' AssessmentId. These statements reuse the shared cmd without creating a new one, so
            ' cmd must already hold a command object or this throws NullReferenceException.
            strQry = "Update USATrialMaster set AssessmentId=6 WHERE TrialId IN (101,102,103,104)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            strQry = "Update USATrialMaster set AssessmentId=1 WHERE TrialId IN (105,106,107)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            strQry = "Update USATrialMaster set AssessmentId=2 WHERE TrialId IN (108)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            strQry = "Update USATrialMaster set AssessmentId=3 WHERE TrialId IN (109)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            strQry = "Update USATrialMaster set AssessmentId=4 WHERE TrialId IN (110)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            strQry = "Update USATrialMaster set AssessmentId=5 WHERE TrialId IN (111)"
            cmd.CommandText = strQry
            cmd.Connection = con
            cmd.ExecuteNonQuery()
            If Err.Number <> 0 Then
                setErrorOut(Err.Description)
            End If
        End If
    End Sub

#End Region

#Region "addDefault values"
    ''' <summary>
    ''' Inserts one tool row. This method has no On Error handling, so a failed insert, such as a
    ''' duplicate ToolId, raises to the caller.
    ''' </summary>
    Private Sub addUSAToolMaster(ByVal ToolId As Long, ByVal ToolName As String,
                                 ByVal con As OleDb.OleDbConnection)
        strQry = "INSERT INTO USAToolMaster(ToolId,ToolName) VALUES(" &
                        strCSV(ToolId, strSQL(ToolName)) & ")"
        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Same pattern as addUSAToolMaster, for criteria. The name goes through strSQL while the
    ''' numeric id is passed to strCSV as it is.
    ''' </summary>
    Private Sub addUSACriteriaMaster(ByVal CriteriaId As Long, ByVal CriteriaName As String,
                                 ByVal con As OleDb.OleDbConnection)
        strQry = "INSERT INTO USACriteriaMaster(CriteriaId,CriteriaName) VALUES(" &
                        strCSV(CriteriaId, strSQL(CriteriaName)) & ")"
        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Writes all five columns on every call. When subjectCode or subjectStatus is left out,
    ''' Nothing is passed through strSQL for those columns.
    ''' </summary>
    Private Sub addUSASubjectMaster(ByVal subjectId As Long, ByVal subjectName As String, ByVal shortName As String,
                                ByVal con As OleDb.OleDbConnection, Optional ByVal subjectCode As String = Nothing, Optional subjectStatus As String = Nothing)
        Dim Query As String = "INSERT INTO USASubjectMaster(SubjectId,SubjectName,ShortName ,SubjectCode,SubjectStatus) VALUES(" &
                        strCSV(subjectId, strSQL(subjectName), strSQL(shortName), strSQL(subjectCode), strSQL(subjectStatus)) & ")"
        cmd.CommandText = Query
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' On Error Resume Next makes any failing step, including a duplicate CoursePartId, continue
    ''' silently. A caller cannot tell whether the row was written.
    ''' </summary>
    Private Sub addUSACoursePart(ByVal con As OleDb.OleDbConnection, ByVal CoursePartId As Long, ByVal CourseID As Long, ByVal PartId As Long, ByVal GradeTypeId As Long, ByVal EntryMethod As String)
        On Error Resume Next
        Dim strQuery As String = "INSERT INTO USACoursePart(CoursePartId,CourseId,PartId,GradeTypeId,EntryMethod) " &
            "VALUES (" & strCSV(CoursePartId, CourseID, PartId, GradeTypeId, strSQL(EntryMethod)) & ")"
        cmd.CommandText = strQuery
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Errors are swallowed through On Error Resume Next, as in addUSACoursePart. SlOrder is taken
    ''' as Long, while CreateTables declares SlOrder as short in USACourseSubject_Temp.
    ''' </summary>
    Private Sub addUSACourseSubject(ByVal con As OleDb.OleDbConnection, ByVal CourseSubjectId As Long, ByVal CoursePartId As Long, ByVal SubjectId As Long, ByVal SlOrder As Long, ByVal ReportCardSubject As String)
        On Error Resume Next
        Dim strQuery As String = "INSERT INTO USACourseSubject(CourseSubjectId,CoursePartId,SubjectId,SlOrder,ReportCardSubject) " &
            "VALUES (" & strCSV(CourseSubjectId, CoursePartId, SubjectId, SlOrder, strSQL(ReportCardSubject)) & ")"
        cmd.CommandText = strQuery
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Errors are swallowed through On Error Resume Next. Weightage and AssessmentOrder are passed
    ''' as Long, and ConsiderPromotion is the only value that goes through strSQL.
    ''' </summary>
    Private Sub addUSACourseSubjectAssessment(ByVal con As OleDb.OleDbConnection, ByVal CourseSubjectAssessmentId As Long, ByVal CourseSubjectId As Long,
                                              ByVal AssessmentId As Long, ByVal Weightage As Long, ByVal AssessmentOrder As Long, ByVal ConsiderPromotion As String)
        On Error Resume Next
        Dim strQuery As String = "INSERT INTO USACourseSubjectAssessment(CourseSubjectAssessmentId,CourseSubjectId,AssessmentId,Weightage,AssessmentOrder,ConsiderPromotion) " &
            "VALUES (" & strCSV(CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, strSQL(ConsiderPromotion)) & ")"
        cmd.CommandText = strQuery
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' This overload takes the connection first and swallows errors with On Error Resume Next. The
    ''' overload further down writes the same six columns but lets errors propagate.
    ''' </summary>
    Private Sub addUSACourseSubjectTrial(ByVal con As OleDb.OleDbConnection, ByVal CourseSubjectTrialId As Long, ByVal CourseSubjectAssessmentId As Long, ByVal TermId As Long,
                                         ByVal TrialId As Long, ByVal TrialOrder As Long, ByVal MaxMark As Long)
        On Error Resume Next
        Dim strQuery As String = "INSERT INTO USACourseSubjectTrial(CourseSubjectTrialId,CourseSubjectAssessmentId,TermId,TrialId,TrialOrder,MaxMark) " &
            "VALUES (" & strCSV(CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) & ")"
        cmd.CommandText = strQuery
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Writes TrialId, TrialName and AssessmentId, so the AssessmentId column that
    ''' modifyUSATrialMaster adds must already exist. There is no error suppression here.
    ''' </summary>
    Private Sub addUSATrialMaster(ByVal TrialId As Long, ByVal TrialName As String, ByVal AssessmentId As Long, ByVal con As OleDb.OleDbConnection)
        strQry = "INSERT INTO USATrialMaster(TrialId,TrialName,AssessmentId) VALUES(" &
                        strCSV(TrialId, strSQL(TrialName), AssessmentId) & ")"
        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Writes the same columns as the earlier addUSACourseSubjectTrial overload, but takes the
    ''' connection last, uses the shared strQry, and does not suppress errors.
    ''' </summary>
    Private Sub addUSACourseSubjectTrial(ByVal CourseSubjectTrialId As Long, ByVal CourseSubjectAssessmentId As Long, ByVal TermId As Long, ByVal TrialId As Long, ByVal TrialOrder As Long, ByVal MaxMark As Long, ByVal con As OleDb.OleDbConnection)
        strQry = "INSERT INTO USACourseSubjectTrial(CourseSubjectTrialId,CourseSubjectAssessmentId,TermId,TrialId,TrialOrder,MaxMark) VALUES(" &
                        strCSV(CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) & ")"
        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.ExecuteNonQuery()
    End Sub

#End Region
#Region "my code"
    ''' <summary>
    ''' Runs the reset at most once. It acts only when gAcademicYearDesc is "2018-2019", when the
    ''' Params key 1819_Special_Patch still reads "False", and when USATrialRemarksEntry is empty.
    ''' VersionStatus starts at 0 and is set to 1 when remarks already exist or when any exception
    ''' is caught.
    ''' </summary>
    Private Sub SpecialPatch1819()
        VersionStatus = 0
        Dim dt As New DataTable
        Dim tranObj As OleDb.OleDbTransaction
        Dim isSpecialPatchRunning As Boolean = False

        Try
            Me.Cursor = Cursors.WaitCursor
            If gAcademicYearDesc = "2018-2019" Then
                ' Registers the flag key with the value "False" on conReg before it is read back.
                ' The SELECT below finds a row only while the stored value is still "False".
                parameterNewEntry("1819_Special_Patch", "False", "", "P", "USA", conReg)
                strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch"") AND ((Params.SValue)=""False""))"
                dt = New DataTable
                dt = getDataTable(strQry, conReg, Nothing)
                ' No matching row means the flag already reads "True", so nothing is changed and
                ' VersionStatus stays 0.
                If dt.Rows.Count > 0 Then
                    strQry = "SELECT USATrialRemarksEntry.* 
                                  FROM USATrialRemarksEntry"
                    dt = New DataTable
                    dt = getDataTable(strQry, conSchool, Nothing)
                    ' The reset runs only when no remark entries exist yet. If any exist, no
                    ' tables are touched.
                    If dt.Rows.Count = 0 Then
                        ' All four steps below share tranObj on conSchool, so an exception in any
                        ' of them reaches the catch while isSpecialPatchRunning is True, and the
                        ' transaction is rolled back.
                        tranObj = conSchool.BeginTransaction
                        isSpecialPatchRunning = True

                        ' CreateTables runs first, and each of the following steps is handed the
                        ' same transaction.
                        CreateTables(tranObj)
                        insertValuesToTables(tranObj)

                        DeleteSettings(tranObj)
                        ResetSettings(tranObj)

                        tranObj.Commit()
                        isSpecialPatchRunning = False

                        ' The flag is updated on conReg after the commit and outside the
                        ' transaction. isSpecialPatchRunning is already False here, so a failure
                        ' at this point reaches the catch without a rollback, and the committed
                        ' changes remain.
                        strQry = "UPDATE Params Set Params.SValue = ""True"" WHERE (((Params.SKey)=""1819_Special_Patch""))"
                        cmd = New OleDb.OleDbCommand(strQry, conReg)
                        cmd.ExecuteNonQuery()

                        isSpecialPatchRunning = False
                        btnPatch.Select()
                    Else
                        btnRestore.Visible = False
                        VersionStatus = 1
                    End If
                End If
            End If
            ' Runs on every path that finishes without an exception, so the restore button ends
            ' hidden whether or not the patch ran.
            btnRestore.Visible = False
            Me.Cursor = Cursors.Default

        Catch ex As Exception
            Me.Cursor = Cursors.Default
            ' Rollback happens only between BeginTransaction and Commit. Before BeginTransaction,
            ' tranObj is still Nothing and the flag is False, so nothing is rolled back.
            If isSpecialPatchRunning = True Then
                tranObj.Rollback()
            End If
            btnRestore.Visible = False
            VersionStatus = 1
            Exit Sub
        End Try
    End Sub
    ''' <summary>
    ''' After the settings were copied to the _Temp tables and emptied, this seeds again, inside
    ''' tranObj, the default layout the patch gives a new year: the three parts of courses six to ten
    ''' and the trials of the tabulation method.
    ''' </summary>
    Private Sub ResetSettings(ByVal tranObj As OleDb.OleDbTransaction)
        ' The five course names are resolved to ids. Any course that getCourseId reports as -1 is
        ' skipped, so no parts are written for it.
        Dim courses() As String = {gcnstCourseSix, gcnstCourseSeven, gcnstCourseEight, gcnstCourseNine, gcnstCourseTen}
        For i As Integer = 0 To courses.Length - 1
            Dim courseId As Long = getCourseId(conSchool, courses(i), tranObj)
            ' For i = 0 to 2 (courses six to eight) this picks the three-point scale, and for i =
            ' 3 and 4 (nine and ten) the fifth-point scale. IIf returns Object, which is converted
            ' to Long here.
            Dim scaleId As Long = IIf(i < 3, gcnstThreePointScaleId, gcnstFifthPointScaleId)
            If courseId <> -1 Then
                ' The part ids step by 3 per course. Course six (i = 0) gets 101, 102 and 103, and
                ' course ten (i = 4) gets 113, 114 and 115. Part 1 always uses the eight-point
                ' scale with "M", and parts 2 and 3 use scaleId with "G".
                addUSACoursePart(conSchool, 101 + 3 * i, courseId, gcnstPart1Id, gcnstEightPointScaleId, "M", tranObj)
                addUSACoursePart(conSchool, 102 + 3 * i, courseId, gcnstPart2Id, scaleId, "G", tranObj)
                addUSACoursePart(conSchool, 103 + 3 * i, courseId, gcnstPart3Id, scaleId, "G", tranObj)
            End If
        Next
        ' trials and assessments are paired by index, so both arrays must stay the same length, or
        ' assessments(i) throws IndexOutOfRangeException.
        Dim trials() As String = {"PPT1", "PPT2", "PPT3", "MA1", "MA2", "MA3", "PF1"}
        Dim assessments() As Long = {7, 7, 7, 8, 8, 8, 9}
        ' Trial ids are 501 plus the index. PPT1 becomes 501 with assessment 7, MA1 becomes 504
        ' with assessment 8, and PF1 becomes 507 with assessment 9.
        For i As Integer = 0 To trials.Length - 1
            addUSATrialMaster(501 + i, trials(i), assessments(i), conSchool, tranObj)
        Next
    End Sub
    ''' <summary>
    ''' Creates each _Temp table only when it is missing. Every CREATE runs on conSchool inside
    ''' tranObj. No relations are set on these tables.
    ''' </summary>
    Private Sub CreateTables(ByVal tranObj As OleDb.OleDbTransaction)
        If isTableExists("USATrialMaster_Temp", conSchool) = False Then
            ' Holds only TrialId and TrialName, without the AssessmentId column that
            ' modifyUSATrialMaster adds to USATrialMaster.
            strQry = " CREATE TABLE USATrialMaster_Temp" &
                " (" &
                "  TrialId" & vbTab & "long not null PRIMARY KEY ," &
                "  TrialName text(50) not null" &
                ") "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACoursePart_Temp", conSchool) = False Then
            ' Has the same five columns that addUSACoursePart writes to USACoursePart.
            strQry = " CREATE TABLE USACoursePart_Temp" &
                " (" &
                "  CoursePartId long not null PRIMARY KEY ," &
                "  CourseId long not null ," &
                " PartId long not null ," &
                "  GradeTypeId long not null ," &
                " EntryMethod char(1) not null" &
                " )"
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubject_Temp", conSchool) = False Then
            ' Mirrors the columns that addUSACourseSubject writes, with SlOrder stored as short.
            strQry = " CREATE TABLE USACourseSubject_Temp" &
                " (" &
                "  CourseSubjectId long not null PRIMARY KEY ," &
                "  CoursePartId long not null ," &
                " SubjectId long not null ," &
                "  SlOrder short not null ," &
                " ReportCardSubject char(1) not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubjectAssessment_Temp", conSchool) = False Then
            ' Mirrors the columns that addUSACourseSubjectAssessment writes, with Weightage and
            ' AssessmentOrder stored as short.
            strQry = " CREATE TABLE USACourseSubjectAssessment_Temp" &
                " (" &
                "  CourseSubjectAssessmentId long not null PRIMARY KEY ," &
                "  CourseSubjectId long not null ," &
                " AssessmentId long not null ," &
                "  Weightage short not null ," &
                " AssessmentOrder short not null ," &
                "  ConsiderPromotion char(1) not null" &
                " )"
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubjectTrial_Temp", conSchool) = False Then
            ' Mirrors the six columns that both addUSACourseSubjectTrial overloads write.
            strQry = " CREATE TABLE USACourseSubjectTrial_Temp" &
                " (" &
                "  CourseSubjectTrialId long not null PRIMARY KEY ," &
                "  CourseSubjectAssessmentId long not null ," &
                " TermId long not null ," &
                "  TrialId long not null ," &
                " TrialOrder short not null ," &
                "  MaxMark short not null" &
                " )"
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USAStudentOptions_Temp", conSchool) = False Then
            ' Same layout as the USAStudentOptions table created by tableUSAStudentOptions.
            strQry = " CREATE TABLE USAStudentOptions_Temp" &
                " (" &
                "  OptionId long not null PRIMARY KEY ," &
                "  AdmissionNo long not null ," &
                " CourseSubjectId long not null ," &
                "  SubjectId long not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubjectTrialTool_Temp", conSchool) = False Then
            ' Same layout as USACourseSubjectTrialTool in tableUSACourseSubjectTrialTool.
            strQry = " CREATE TABLE USACourseSubjectTrialTool_Temp" &
                " (" &
                "  CourseSubjectTrialToolId long not null PRIMARY KEY ," &
                "  CourseSubjectTrialId long not null ," &
                " ToolId long not null ," &
                "  MaxMark short not null ," &
                " ToolOrder short not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseSubjectToolCriteria_Temp", conSchool) = False Then
            ' Same layout as USACourseSubjectToolCriteria in tableUSACourseSubjectToolCriteria.
            strQry = " CREATE TABLE USACourseSubjectToolCriteria_Temp" &
                " (" &
                "  CourseSubjectToolCriteriaId long not null PRIMARY KEY ," &
                "  CourseSubjectTrialToolId long not null ," &
                " CriteriaId long not null ," &
                "  MaxMark short not null ," &
                " CriteriaOrder short not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACoursePeriodicAssessment_Temp", conSchool) = False Then
            ' TermId is the only nullable column here, so a row can exist without a term.
            strQry = " CREATE TABLE USACoursePeriodicAssessment_Temp" &
                " (" &
                "  CoursePeriodicId long not null PRIMARY KEY ," &
                "  CourseId long not null ," &
                "  TermId long null ," &
                " PeriodicAssessmentId long not null ," &
                " PeriodicOrder short not null ," &
                " AssessmentId long not null" &
                ") "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACoursePeriodicAssessmentDet_Temp", conSchool) = False Then
            ' ConvertFunction is a single text character, and each row ties a trial to one
            ' CoursePeriodicId.
            strQry = " CREATE TABLE USACoursePeriodicAssessmentDet_Temp" &
                " (" &
                "  CoursePeriodicDetId long not null PRIMARY KEY ," &
                "  CoursePeriodicId long not null ," &
                "  TrialId long not null ," &
                " ConvertScore short not null ," &
                " ConvertFunction text(1) not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseFinalSetting_Temp", conSchool) = False Then
            ' AvgBestSum, AvgBestCount and SumBestCount are all nullable, so a setting row can
            ' leave any of them unset.
            strQry = " CREATE TABLE USACourseFinalSetting_Temp" &
                " (" &
                "  FinalSettingId long not null PRIMARY KEY ," &
                "  CourseSubjectAssessmentId long not null ," &
                " TermId long not null ," &
                " AvgBestSum char(1) null, AvgBestCount  short null , SumBestCount  short null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

        If isTableExists("USACourseFinalSettingDet_Temp", conSchool) = False Then
            ' Each row links one TrialId to a FinalSettingId from USACourseFinalSetting_Temp. No
            ' relation enforces that link.
            strQry = " CREATE TABLE USACourseFinalSettingDet_Temp" &
                " (" &
                "  FinalSettingDetId long not null PRIMARY KEY ," &
                "  FinalSettingId long not null ," &
                " TrialId long not null" &
                " ) "
            cmd = New OleDb.OleDbCommand(strQry, conSchool, tranObj)
            cmd.ExecuteNonQuery()
        End If

    End Sub

#End Region

End Class
