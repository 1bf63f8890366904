' Upgrades the school's data step by step. Each version_ routine applies one schema or settings
' change, either once through the registry connection conReg or to every academic-year database
' listed in its AcademicYear table. The per-year routines reuse the shared concurrentyear
' connection, closing it and pointing it at each year's .mdb file in turn. They call helpers that
' check before changing anything, so a rerun does not add a table or column twice, and follow-up
' steps such as foreign keys or default updates run only when the helper reports that it made a
' change. Errors are not raised; setErrorOut appends them to RtbMessage and clears Err. The SMS
' helpers share the formatId field, so SMSFormatEntry must run before the content rows of its
' format.
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    Private Sub version_1_1_0_33()
        ' Works through every academic year recorded in the registry, newest first because of the
        ' descending AcademicYearID order. The loop reuses the shared dt, k, strQry and
        ' concurrentyear fields.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        For k = 0 To dt.Rows.Count - 1
            If Not (concurrentyear Is Nothing) Then
                ' The connection is closed before its ConnectionString is replaced, because an
                ' open OleDbConnection will not accept a new connection string.
                If concurrentyear.State = ConnectionState.Open Then
                    concurrentyear.Close()
                End If
            End If
            ' Each year has its own Jet database file. Its name joins the data path, SCHOOL,
            ' getConShort of the year's Description and the .mdb extension.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(CStr(dt.Rows(k).Item("Description"))) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            ' createNewField returns True only when it actually added TrialId in this call, so the
            ' foreign key to USATrialMaster is attempted once and not on every rerun.
            If createNewField(concurrentyear, "USAAttendanceMaster", "TrialId", "long NULL") Then
                setRelation("USAAttendanceMaster", "USATrialMaster", "TrialId", "TrialId", concurrentyear)
                ' Any error still recorded in Err after the relation step is logged and cleared,
                ' so it does not carry into the next year's iteration.
                If Err.Number <> 0 Then
                    setErrorOut(Err.Number)
                End If
            End If
        Next
    End Sub


    Private Sub version_1_1_0_34()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        For k = 0 To dt.Rows.Count - 1
            If Not (concurrentyear Is Nothing) Then
                If concurrentyear.State = ConnectionState.Open Then
                    concurrentyear.Close()
                End If
            End If
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(CStr(dt.Rows(k).Item("Description"))) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' Order matters. USACoursePromotionSetting comes first because each rank-list header
            ' table references its PromotionSettingId, and each header table comes before its Det
            ' table, whose RankListId references it. Each helper skips a table that already
            ' exists.
            tableUSACoursePromotionSetting(concurrentyear)
            tableUSATrialRankList(concurrentyear)
            tableUSATrialRankListDet(concurrentyear)
            tableUSAPeriodicRankList(concurrentyear)
            tableUSAPeriodicRankListDet(concurrentyear)
            tableUSATermRankList(concurrentyear)
            tableUSATermRankListDet(concurrentyear)
            tableUSAUserPowerFinalSubSubject(concurrentyear)
        Next

    End Sub

    Private Sub tableUSACoursePromotionSetting(con As OleDb.OleDbConnection)
        ' The table and its relations are created only when the table is absent; an existing table
        ' is left as it is, even if its columns differ.
        If Not isTableExists("USACoursePromotionSetting", con) Then
            strQry = " CREATE TABLE USACoursePromotionSetting" & _
            " (" & _
            "  PromotionSettingId long not null PRIMARY KEY , " & _
            " CourseId long not null , PromotionMethod smallint not null" & _
            " )"

            ' Relations are added only after a successful CREATE; createNewTable has already
            ' logged a failed create.
            If createNewTable(strQry, con) Then
                setRelation("USACoursePromotionSetting", "Courses_Rel", "CourseId", "CourseId", con)
            End If
            
        End If
    End Sub

    Private Sub tableUSATrialRankList(con As OleDb.OleDbConnection)

        If Not isTableExists("USATrialRankList", con) Then
            strQry = " CREATE TABLE USATrialRankList" & _
            " (" & _
            "  RankListId long not null PRIMARY KEY , " & _
            " CourseId long not null , PromotionSettingId long not null , AdmissionNo long not null , TermId long not null , TrialId	 long not null , DivisionRank long  null , CourseRank long  null , DivisionPercRank decimal(8,2)  null , CoursePercRank decimal(8,2)  null )"

            ' Five foreign keys tie each row to its course, promotion setting, student, term and
            ' trial. setRelation logs each failed key separately and does not stop, so the
            ' remaining keys are still tried.
            If createNewTable(strQry, con) Then
                setRelation("USATrialRankList", "Courses_Rel", "CourseId", "CourseId", con)
                setRelation("USATrialRankList", "USACoursePromotionSetting", "PromotionSettingId", "PromotionSettingId", con)
                setRelation("USATrialRankList", "StudentsUSA", "AdmissionNo", "AdmissionNo", con)
                setRelation("USATrialRankList", "USATermMaster", "TermId", "TermId", con)
                setRelation("USATrialRankList", "USATrialMaster", "TrialId", "TrialId", con)


            End If
            
        End If
    End Sub

    Private Sub tableUSATrialRankListDet(con As OleDb.OleDbConnection)
        If Not isTableExists("USATrialRankListDet", con) Then
            strQry = " CREATE TABLE USATrialRankListDet" & _
            " (" & _
            "  RankListDetId long not null PRIMARY KEY , " & _
            " RankListId long not null , CourseSubjectId long not null , DivisionRank long  null , CourseRank long  null , SubjectId long  null , SubDivisionRank long  null , SubCourseRank long  null ) "

            ' SubjectId is nullable, so its relation to USASubjectMaster constrains only the rows
            ' that fill it.
            If createNewTable(strQry, con) Then
                setRelation("USATrialRankListDet", "USATrialRankList", "RankListId", "RankListId", con)
                setRelation("USATrialRankListDet", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con)
                 setRelation("USATrialRankListDet", "USASubjectMaster", "SubjectId", "SubjectId", con)


            End If
          
        End If
    End Sub

    Private Sub tableUSAPeriodicRankList(con As OleDb.OleDbConnection)

        If Not isTableExists("USAPeriodicRankList", con) Then
            strQry = " CREATE TABLE USAPeriodicRankList (  RankListId long not null PRIMARY KEY ,  CourseId long not null , PromotionSettingId long not null , AdmissionNo long not null , TermId long not null , PeriodicAssessmentId long not null , DivisionRank long  null , CourseRank long  null , DivisionPercRank decimal(8,2)  null , CoursePercRank decimal(8,2)  null )"
            
            ' Same shape as USATrialRankList, but keyed to a periodic assessment instead of a
            ' trial.
            If createNewTable(strQry, con) Then
                setRelation("USAPeriodicRankList", "Courses_Rel", "CourseId", "CourseId", con)
                setRelation("USAPeriodicRankList", "USACoursePromotionSetting", "PromotionSettingId", "PromotionSettingId", con)
                setRelation("USAPeriodicRankList", "StudentsUSA", "AdmissionNo", "AdmissionNo", con)
                setRelation("USAPeriodicRankList", "USATermMaster", "TermId", "TermId", con)
                setRelation("USAPeriodicRankList", "USAPeriodicAssessment", "PeriodicAssessmentId", "PeriodicAssessmentId", con)

            End If
            
        End If
    End Sub

    Private Sub tableUSAPeriodicRankListDet(con As OleDb.OleDbConnection)

        If Not isTableExists("USAPeriodicRankListDet", con) Then
            strQry = " CREATE TABLE USAPeriodicRankListDet (  RankListDetId long not null PRIMARY KEY ,  RankListId long not null , CourseSubjectId long not null , DivisionRank long  null , CourseRank long  null , SubjectId long  null , SubDivisionRank long  null , SubCourseRank long  null ) "
            If createNewTable(strQry, con) Then
                setRelation("USAPeriodicRankListDet", "USAPeriodicRankList", "RankListId", "RankListId", con)
                 setRelation("USAPeriodicRankListDet", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con)
                 setRelation("USAPeriodicRankListDet", "USASubjectMaster", "SubjectId", "SubjectId", con)
            End If


        End If
        
    End Sub

    Private Sub tableUSATermRankList(con As OleDb.OleDbConnection)

        If Not isTableExists("USATermRankList", con) Then
            strQry = " CREATE TABLE USATermRankList (  RankListId long not null PRIMARY KEY ,  CourseId long not null , PromotionSettingId long not null , AdmissionNo long not null , TermId long not null , DivisionRank long  null , CourseRank long  null , DivisionPercRank decimal(8,2)  null , CoursePercRank decimal(8,2)  null )"
            ' The term-level table has no trial or assessment column, so only four relations are
            ' set.
            If createNewTable(strQry, con) Then
                setRelation("USATermRankList", "Courses_Rel", "CourseId", "CourseId", con)
                setRelation("USATermRankList", "USACoursePromotionSetting", "PromotionSettingId", "PromotionSettingId", con)
                setRelation("USATermRankList", "StudentsUSA", "AdmissionNo", "AdmissionNo", con)
                setRelation("USATermRankList", "USATermMaster", "TermId", "TermId", con)
            End If

           
        End If
    End Sub
    Private Sub tableUSATermRankListDet(con As OleDb.OleDbConnection)
        If Not isTableExists("USATermRankListDet", con) Then
            strQry = " CREATE TABLE USATermRankListDet (  RankListDetId long not null PRIMARY KEY ,  RankListId long not null , CourseSubjectId long not null , DivisionRank long  null , CourseRank long  null , SubjectId long  null , SubDivisionRank long  null , SubCourseRank long  null ) "

            If createNewTable(strQry, con) Then
                setRelation("USATermRankListDet", "USATermRankList", "RankListId", "RankListId", con)
                setRelation("USATermRankListDet", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con)
                 setRelation("USATermRankListDet", "USASubjectMaster", "SubjectId", "SubjectId", con)
            End If
        
        End If
    End Sub

    Private Sub tableUSAUserPowerFinalSubSubject(con As OleDb.OleDbConnection)
        If Not isTableExists("USAUserPowerFinalSubSubject", con) Then
            strQry = " CREATE TABLE USAUserPowerFinalSubSubject (  FinalSubSubjectId long not null PRIMARY KEY ,  FinalId long not null , SubSubjectId long not null , " & _
                     " Finalised char(1) not null , " & _
                     " LockDate Date  null ) "

            If createNewTable(strQry, con) Then
                setRelation("USAUserPowerFinalSubSubject", "USAUserPowerFinal", "FinalId", "FinalId", con)
                ' SubSubjectId points at USASubjectMaster.SubjectId, so the child and master field
                ' names differ. The default constraint name is built from the master field:
                ' FKUSASubjectMasterUSAUserPowerFinalSubSubjectSubjectId.
                setRelation("USAUserPowerFinalSubSubject", "USASubjectMaster", "SubSubjectId", "SubjectId", con)
              
            End If
          
        End If
    End Sub

    Private Sub version_1_1_0_42()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        For k = 0 To dt.Rows.Count - 1
            If Not (concurrentyear Is Nothing) Then
                If concurrentyear.State = ConnectionState.Open Then
                    concurrentyear.Close()
                End If
            End If
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(CStr(dt.Rows(k).Item("Description"))) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            If createNewField(concurrentyear, "USATrialEntryBy", "CheckStaffId", "long NULL") Then
                ' An explicit constraint name is passed. The default would end in the master
                ' field, giving FKStaffsRelUSATrialEntryByStaffId, while this name ends in
                ' CheckStaffId and so stays distinct from any default-named key between the same
                ' two tables.
                setRelation("USATrialEntryBy", "StaffsRel", "CheckStaffId", "StaffId", concurrentyear, "FKStaffsRelUSATrialEntryByCheckStaffId")
                If Err.Number <> 0 Then
                    setErrorOut(Err.Number)
                End If
            End If
            ' The sub-subject entry table gets the same column and relation, handled on its own so
            ' a failure on one table does not skip the other.
            If createNewField(concurrentyear, "USASubSubjectTrialEntryBy", "CheckStaffId", "long NULL") Then
                setRelation("USASubSubjectTrialEntryBy", "StaffsRel", "CheckStaffId", "StaffId", concurrentyear, "FKStaffsRelUSASubSubjectTrialEntryByCheckStaffId")
                If Err.Number <> 0 Then
                    setErrorOut(Err.Number)
                End If
            End If
        Next

    End Sub

    Private Sub version_1_1_0_53()
        ' Registers one parameter through conReg with the default value "False"; no academic-year
        ' file is opened.
        parameterNewEntry("STUDENTWISE_PDFFILE_REPORTCARDS", "False", "Show Studentwise Pdf file in Report Cards", "P", "USA", conReg)
    End Sub

    Private Sub version_1_1_0_58()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        For k = 0 To dt.Rows.Count - 1
            If Not (concurrentyear Is Nothing) Then
                If concurrentyear.State = ConnectionState.Open Then
                    concurrentyear.Close()
                End If
            End If
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(CStr(dt.Rows(k).Item("Description"))) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()
            ' Existing rows get NULL in the new column, so right after adding it every row is set
            ' to 'N'. Because createNewField returns True only on the run that adds the column,
            ' later reruns do not reset values that have since changed.
            If createNewField(concurrentyear, "USACourseFinalSetting", "IsDirectSum", "char(1) NULL") Then
                strQry = " update USACourseFinalSetting set IsDirectSum=" & strSQL("N")
                cmd = New OleDb.OleDbCommand
                cmd.CommandText = strQry
                cmd.Connection = concurrentyear
                cmd.ExecuteNonQuery()
                If Err.Number <> 0 Then
                    setErrorOut(Err.Number)
                End If
            End If
        Next
    End Sub

    Private Sub version_1_1_0_70()
        ' Registers the parameter with the default "True" through conReg only.
        parameterNewEntry("SHOW_SINGLE_TERM_9_AND_10", "True", "Show Single Term for 9 and 10", "U", "USA", conReg)
    End Sub

    Private Sub version_1_1_0_85()
        ' Runs once against conReg only; the arguments are passed to addAppObjects as given.
        addAppObjects(60027, "Term Report Card - Multiple", "MNUREPORTCARDMULTIPLE", 2, "RALLEREL", 321, conReg, 50029)
    End Sub
    ''' <summary>
    ''' Seeds six named SMS formats for report forms. Each block first calls SMSFormatEntry, which
    ''' sets the shared formatId, and the content rows that follow use it; a content call moved
    ''' above its SMSFormatEntry would attach to the previous format. slOrder gives each piece's
    ''' position in the message. In each block, the last piece carries gSchoolFirstName and is the
    ''' only one passed UserAccess "Y".
    ''' </summary>
    Private Sub addApprovedSMSFormats()
        'Assessment Mark Entry Report SMS Format
        SMSFormatEntry("frmTrialMarkEntryRpt", "Assessment Mark Entry Report")
        ' Rows are keyed by FormatId and ContentsId, so calling again with the same ContentsId in
        ' a format updates that row instead of adding one. Pieces with empty text are stored with
        ' just their ContentsId.
        SMSFormatContentsEntry(formatId, 1, "Dear Parent, Marks of Student", 1)
        SMSFormatContentsEntry(formatId, 10, "", 2)
        SMSFormatContentsEntry(formatId, 3, "as Follows:-", 3)
        SMSFormatContentsEntry(formatId, 11, "", 4)
        ' Passing "Y" marks this row so later runs leave it as stored, because
        ' SMSFormatContentsEntry updates only rows whose UserAccess is still 'N'.
        SMSFormatContentsEntry(formatId, 4, gSchoolFirstName, 5, "Y")

        'Assessment Mark Entry Report_2 SMS Format
        SMSFormatEntry("frmTrialMarkEntryRpt", "Assessment Mark Entry Report_2")
        SMSFormatContentsEntry(formatId, 1, "Dear Parent,", 1)
        SMSFormatContentsEntry(formatId, 32, "", 2)
        SMSFormatContentsEntry(formatId, 3, "marks of", 3)
        SMSFormatContentsEntry(formatId, 10, "", 4)
        SMSFormatContentsEntry(formatId, 4, "of", 5)
        SMSFormatContentsEntry(formatId, 30, "", 6)
        SMSFormatContentsEntry(formatId, 11, "", 7)
        ' Here the school-name piece is ContentsId 5 at position 8, while in the first format it
        ' is ContentsId 4 at position 5. ContentsId and slOrder are set independently.
        SMSFormatContentsEntry(formatId, 5, gSchoolFirstName, 8, "Y")

        'Tool Mark Entry Report 
        SMSFormatEntry("frmToolRpt", "Tool Mark Entry Report")
        SMSFormatContentsEntry(formatId, 1, "Dear Parent, Score sheet of your child", 1)
        SMSFormatContentsEntry(formatId, 10, "", 2)
        SMSFormatContentsEntry(formatId, 3, "for", 3)
        SMSFormatContentsEntry(formatId, 32, "", 4)
        SMSFormatContentsEntry(formatId, 4, "as follows,", 5)
        SMSFormatContentsEntry(formatId, 33, "", 6)
        SMSFormatContentsEntry(formatId, 11, "", 7)
        SMSFormatContentsEntry(formatId, 5, gSchoolFirstName, 8, "Y")

        'Co-Scholastic Assessment Mark Entry Report
        SMSFormatEntry("frmco_scholasticAssessmentRpt", "Co-Scholastic Assessment Mark Entry Report")
        SMSFormatContentsEntry(formatId, 1, "Dear Parent, Marks of", 1)
        SMSFormatContentsEntry(formatId, 10, "", 2)
        SMSFormatContentsEntry(formatId, 3, "as Follows:-", 3)
        SMSFormatContentsEntry(formatId, 11, "", 4)
        SMSFormatContentsEntry(formatId, 4, gSchoolFirstName, 5, "Y")

        'Term Report - Promotion Based
        SMSFormatEntry("frmTermPromotionRpt", "Term Report - Promotion Based")
        SMSFormatContentsEntry(formatId, 1, "Dear Parent, Marks of", 1)
        SMSFormatContentsEntry(formatId, 10, "", 2)
        SMSFormatContentsEntry(formatId, 3, "as Follows:-", 3)
        SMSFormatContentsEntry(formatId, 11, "", 4)
        SMSFormatContentsEntry(formatId, 4, gSchoolFirstName, 5, "Y")

        'Tabulation Analysis
        SMSFormatEntry("frmGeneralTabulationRpt", "Tabulation Analysis")
        SMSFormatContentsEntry(formatId, 1, "Dear Parent, Score sheet of your child", 1)
        SMSFormatContentsEntry(formatId, 10, "", 2)
        SMSFormatContentsEntry(formatId, 3, "for", 3)
        SMSFormatContentsEntry(formatId, 32, "", 4)
        SMSFormatContentsEntry(formatId, 4, "as follows:-", 5)
        SMSFormatContentsEntry(formatId, 11, "", 6)
        SMSFormatContentsEntry(formatId, 5, gSchoolFirstName, 7, "Y")

    End Sub

    ''' <summary>
    ''' Finds or creates the CustomSMSFormat row for a report name and format name pair, and leaves
    ''' its id in the shared formatId field for the SMSFormatContentsEntry calls that follow.
    ''' ExecuteScalar returns Nothing when no row matches, which leads to an insert with an id from
    ''' getNewUnreservedId. Otherwise the query is run a second time to read the existing id.
    ''' </summary>
    Private Sub SMSFormatEntry(RptName As String, FormatName As String)
        On Error Resume Next
        Dim strQry As String
        strQry = "SELECT FormatId FROM CustomSMSFormat WHERE FormatName=" & strSQL(FormatName) & " AND RptName=" & strSQL(RptName)
        cmd = New OleDb.OleDbCommand(strQry, conReg)
        If cmd.ExecuteScalar Is Nothing Then
            formatId = getNewUnreservedId("FormatId", "CustomSMSFormat", conReg, Nothing)
            strQry = "INSERT INTO CustomSMSFormat(FormatId,RptName, FormatName) VALUES(" & strCSV(formatId, strSQL(RptName), strSQL(FormatName)) & ")"
            cmd = New OleDb.OleDbCommand
            cmd.CommandText = strQry
            cmd.Connection = conReg
            cmd.ExecuteNonQuery()
        Else
            formatId = CInt(cmd.ExecuteScalar)
        End If
    End Sub

    ''' <summary>
    ''' Inserts or updates one piece of an SMS format. A missing (FormatId, ContentsId) pair is
    ''' inserted with all the given values. An existing pair is updated only while its stored
    ''' UserAccess is 'N', so rows marked 'Y' keep their contents and order. An existing 'N' row
    ''' updated with "Y" becomes 'Y' and is left alone from then on.
    ''' </summary>
    Private Sub SMSFormatContentsEntry(FormatId As Integer, ContentsId As Integer, Contents As String, slOrder As Integer, Optional UserAccess As String = "N")
        On Error Resume Next
        Dim strQry As String
        strQry = "SELECT FormatId FROM CustomSMSFormatDet WHERE FormatId=" & FormatId & " AND ContentsId=" & ContentsId
        cmd = New OleDb.OleDbCommand(strQry, conReg)
        If cmd.ExecuteScalar Is Nothing Then
            strQry = "INSERT INTO CustomSMSFormatDet(FormatId,ContentsId, Contents,slOrder,UserAccess) VALUES(" & strCSV(FormatId, ContentsId, strSQL(Contents), slOrder, strSQL(UserAccess)) & ")"
            cmd = New OleDb.OleDbCommand
            cmd.CommandText = strQry
            cmd.Connection = conReg
            cmd.ExecuteNonQuery()
        Else
            ' The value read back is the FormatId already matched by the WHERE clause, so the
            ' parameter keeps the same value.
            FormatId = CInt(cmd.ExecuteScalar)
            strQry = " UPDATE CustomSMSFormatDet SET  Contents =" & strSQL(Contents) & " ,slOrder =" & slOrder & " ,UserAccess=" & strSQL(UserAccess) & " WHERE FormatId=" & FormatId & " AND ContentsId=" & ContentsId & " AND UserAccess='N'"
            cmd = New OleDb.OleDbCommand
            cmd.CommandText = strQry
            cmd.Connection = conReg
            cmd.ExecuteNonQuery()
        End If
    End Sub

    ''' <summary>
    ''' Checks for a table with a query that returns no rows and succeeds only if the table exists.
    ''' Any exception, not only a missing table, is reported as False, and callers then try to
    ''' create the table.
    ''' </summary>
    Private Function isTableExists(tableName As String, cn As OleDb.OleDbConnection) As Boolean
        Dim exists As Boolean
        Try
            Dim qry As String = "SELECT 1 FROM " & tableName & " WHERE 1=2"
            Dim cmdCheck As New OleDb.OleDbCommand(qry, cn)
            Dim daCheck As New OleDb.OleDbDataAdapter(cmdCheck)
            Dim dsCheck As New DataSet
            daCheck.Fill(dsCheck)
            dsCheck.Dispose()
            daCheck.Dispose()
            exists = True
        Catch ex As Exception
            exists = False
        End Try
        Return exists
    End Function

    ''' <summary>
    ''' Returns True only if the CREATE statement ran. On failure the message goes to RtbMessage,
    ''' and False stops the caller from adding relations.
    ''' </summary>
    Private Function createNewTable(createTableQry As String, cn As OleDb.OleDbConnection) As Boolean
        Dim created As Boolean
        Try
            ExecuteSqlQuery(createTableQry, cn)
            created = True
        Catch ex As Exception
            created = False
            setErrorOut(ex.Message)
        End Try
        Return created
    End Function

    ''' <summary>
    ''' Runs a statement on conVal, or on conSchool when no connection is given. It has no error
    ''' handling of its own, so exceptions go to the caller's Try block or are absorbed by the
    ''' caller's On Error Resume Next.
    ''' </summary>
    Private Sub ExecuteSqlQuery(sqlQry As String, Optional ByRef conVal As OleDb.OleDbConnection = Nothing)
        Dim cmdExec As New OleDb.OleDbCommand
        cmdExec.CommandText = sqlQry
        If IsNothing(conVal) Then
            cmdExec.Connection = conSchool
        Else
            cmdExec.Connection = conVal
        End If
        cmdExec.ExecuteNonQuery()
    End Sub

    Private Sub setRelation(childTable As String, masterTable As String, childRelField As String, masterRelField As String, cn As OleDb.OleDbConnection, Optional constraintName As String = "")
        Try
            ' The default name joins FK, the master table, the child table and the master field.
            ' For example, child USATermRankList, master USATermMaster and field TermId give
            ' FKUSATermMasterUSATermRankListTermId.
            If constraintName = "" Then
                constraintName = "FK" & masterTable & childTable & masterRelField
            End If
            ' Writes the statement into the shared strQry field, so after this call strQry holds
            ' the ALTER text.
            strQry = "ALTER TABLE " & childTable & " ADD CONSTRAINT " & constraintName & " FOREIGN KEY ( " & childRelField & ") REFERENCES " & masterTable & "(" & masterRelField & ")"
            ExecuteSqlQuery(strQry, cn)
        Catch ex As Exception
            ' A failed constraint is logged with both tables and both fields and is not rethrown,
            ' so the caller's remaining relations still run.
            setErrorOut(childTable & " and " & masterTable & " " & masterRelField & " <---> " & childRelField & " " & ex.Message)
        End Try
    End Sub

    Private Sub setErrorOut(errMsg As String)
        ' Appends one line to RtbMessage and clears Err, so callers using On Error Resume Next see
        ' Err.Number as 0 afterwards. Integer error numbers passed in are converted to text.
        RtbMessage.Text = RtbMessage.Text & vbCrLf & errMsg
        Err.Clear()
    End Sub

    ''' <summary>
    ''' Checks for the column with a query that returns no rows. An error means the column or its
    ''' table is missing, and ALTER TABLE ADD COLUMN is tried. The result is True only when the
    ''' column was added in this call; an existing column or a failed ALTER returns the default
    ''' False, so follow-up work runs once. With fieldSize -1 the type is used as written, such as
    ''' "long NULL"; with fieldSize 50 and type "text" the column becomes text(50).
    ''' </summary>
    Private Function createNewField(conval As OleDb.OleDbConnection, tableName As String, FieldName As String, fieldType As String, Optional fieldSize As Integer = -1) As Boolean
        On Error Resume Next
        Dim dtField As New DataTable
        strQry = "SELECT " & FieldName & " FROM " & tableName & " WHERE 1=2"
        dtField = New DataTable
        dtField = getDataTable(strQry, conval, Nothing)
        If Err.Number <> 0 Then
            ' Clears the check's error so that the test after the ALTER reflects only the ALTER
            ' itself.
            Err.Clear()
            If fieldSize = -1 Then
                strQry = "ALTER TABLE " & tableName & " ADD COLUMN " & FieldName & " " & fieldType
            Else
                strQry = "ALTER TABLE " & tableName & " ADD COLUMN " & FieldName & " " & fieldType & "(" & fieldSize & ")"
            End If
            ExecuteSqlQuery(strQry, conval)
            If Err.Number <> 0 Then
                setErrorOut(Err.Description)
            Else
                createNewField = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Works the other way from createNewField: the column is dropped only if the check query
    ''' succeeds. A column that is already gone is skipped silently, and only a failed DROP is
    ''' logged.
    ''' </summary>
    Private Sub deleteField(cn As OleDb.OleDbConnection, tableName As String, FieldName As String)
        On Error Resume Next
        strQry = "SELECT " & FieldName & " FROM " & tableName & " WHERE 1=2"
        Dim dtField As New DataTable
        dtField = New DataTable
        dtField = getDataTable(strQry, cn, Nothing)
        If Err.Number <> 0 Then
            Err.Clear()
        Else
            strQry = "ALTER TABLE " & tableName & " DROP COLUMN " & FieldName
            ExecuteSqlQuery(strQry, cn)
            If Err.Number <> 0 Then
                setErrorOut(Err.Description)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Uses a reader to check that the column exists, and alters the column's type only when that
    ''' check raises no error. True means the ALTER ran. A failed ALTER logs the message and returns
    ''' False, and a missing column skips the change with the default False.
    ''' </summary>
    Private Function ModifyFielldType(cn As OleDb.OleDbConnection, tableName As String, FieldName As String, fieldType As String) As Boolean
        On Error Resume Next
        Dim dsField As New DataSet
        Dim qry As String
        Dim reader As OleDb.OleDbDataReader
        Dim cmdField As New OleDb.OleDbCommand
        qry = "SELECT " & FieldName & " FROM " & tableName & " WHERE 1=2"
        cmdField = New OleDb.OleDbCommand(qry, cn)
        reader = cmdField.ExecuteReader()
        reader.Read()
        reader.Close()
        If Err.Number = 0 Then
            qry = "ALTER TABLE " & tableName & " ALTER Column " & FieldName & " " & fieldType
            cmdField = New OleDb.OleDbCommand(qry, cn)
            cmdField.ExecuteNonQuery()
            If Err.Number <> 0 Then
                ModifyFielldType = False
                setErrorOut(Err.Description)
                Err.Clear()
            Else
                ModifyFielldType = True
            End If
        End If
    End Function

    ''' <summary>
    ''' Drops a constraint by its exact name, so the caller must pass the name used when it was
    ''' added, such as the FK name built by setRelation. Failures are logged with the error number
    ''' and description and are not rethrown.
    ''' </summary>
    Private Sub DeleteRelation(childTable As String, cn As OleDb.OleDbConnection, Optional constraintName As String = "")
        Try
            Dim qry As String = "ALTER TABLE " & childTable & " DROP CONSTRAINT " & constraintName
            ExecuteSqlQuery(qry, cn)
        Catch ex As Exception
            setErrorOut(Err.Number & "Relation Not Deleted - " & la(childTable, 15, 1) & " " & Err.Description)
        End Try
    End Sub

    ''' <summary>
    ''' The default index name is IX_ plus the table and field: table USATrialRankList and field
    ''' TermId give IX_USATrialRankList_TermId. Only error number -2147217900 is cleared here; any
    ''' other error stays in Err for the caller.
    ''' </summary>
    Public Sub createIndex(tableName As String, FieldName As String, conVal As OleDb.OleDbConnection, Optional indexname As String = "")
        On Error Resume Next
        Dim qry As String, idxName As String
        If indexname = String.Empty Then
            idxName = "IX_" & tableName & "_" & FieldName
        Else
            idxName = indexname
        End If
        qry = "CREATE INDEX " & idxName & " ON " & tableName & " ( " & FieldName & " )"
        Dim cmdIndex As New OleDb.OleDbCommand(qry, conVal)
        cmdIndex.ExecuteNonQuery()
        If Err.Number = -2147217900 Then
            Err.Clear()
        End If
    End Sub

    ''' <summary>
    ''' Builds one unique index over all the given fields, joined by commas with the trailing comma
    ''' trimmed. Fields AdmissionNo and TermId on table T give CREATE UNIQUE INDEX IX_T ON T (
    ''' AdmissionNo,TermId ). The name depends only on the table, so every call for the same table
    ''' uses IX_T, and the same single error number as in createIndex is cleared.
    ''' </summary>
    Public Sub createUniqueIndex(tableName As String, conVal As OleDb.OleDbConnection, ParamArray FieldName() As String)
        On Error Resume Next
        Dim qry As String, idxName As String
        Dim cmdIndex As OleDb.OleDbCommand
        Dim fieldList As String = String.Empty
        idxName = "IX_" & tableName
        For Each fld As String In FieldName
            fieldList = fieldList & fld & ","
        Next
        fieldList = fieldList.TrimEnd(","c)
        qry = "CREATE UNIQUE INDEX " & idxName & " ON " & tableName & " ( " & fieldList & " )"
        cmdIndex = New OleDb.OleDbCommand(qry, conVal)
        cmdIndex.ExecuteNonQuery()
        If Err.Number = -2147217900 Then
            Err.Clear()
        End If
    End Sub
End Class
