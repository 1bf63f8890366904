' Patch routines that change the per-year school databases and the database behind conReg. Most
' routines read the academic years from conReg and loop over them newest first. For each year they
' point the shared connection concurrentyear at that year's database file, then add fields,
' relations or tables through createNewField, setRelation and createNewTable. Two routines instead
' write a parameter or a custom message format into conReg. All routines share the class fields
' strQry, dt and concurrentyear, so each one overwrites whatever the previous routine left in
' them.
Option Explicit On

Imports System.Data.OleDb
Partial Public Class frmPatch
    Inherits Form

    ''' <summary>
    ''' Adds a nullable SubjectId column to USAUserPower in every year's database and links it to
    ''' USASubjectMaster.
    ''' </summary>
    Private Sub version_1_0_72()
        ' Sorting by AcademicYearID descending makes the loop patch the newest year first; each
        ' returned row stands for one database file.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For i As Integer = 0 To dt.Rows.Count - 1
            ' The connection is closed before its ConnectionString is reassigned, because
            ' OleDbConnection does not allow changing the string while it is open.
            If concurrentyear IsNot Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            ' The file name is gDataPath, then "SCHOOL", then getConShort applied to the year's
            ' Description, then ".mdb". So each row of dt selects a different database, and the
            ' password comes from Decrypt.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' setRelation runs only when createNewField returns True, so the relation is added at
            ' most once per call that actually creates the field.
            If createNewField(concurrentyear, "USAUserPower", "SubjectId", "long NULL", -1) Then
                setRelation("USAUserPower", "USASubjectMaster", "SubjectId", "SubjectId", concurrentyear, "")
                ' Any error number left set after setRelation is passed to setErrorOut instead of
                ' stopping the loop.
                If Err.Number <> 0 Then setErrorOut(Err.Number)
            End If

        Next
    End Sub
    ''' <summary>
    ''' Adds the "Tool Mark Entry Report" message format to conReg: one CustomSMSFormat header row
    ''' and thirteen CustomSMSFormatDet rows that share its FormatId.
    ''' </summary>
    Private Sub version_1_0_75()
        ''#1 start CustomSMSFormat - Tool Mark Entry Report
        Dim hshIn As New Hashtable
        Dim rptName As String = "frmToolRpt"
        Dim formatName As String = "Tool Mark Entry Report"

        ' The new FormatId is taken from getNewIdCustomSMS limited to FormatId values below 100.
        ' The existence check below uses the same range.
        Dim formatIdBiometric As Long = getNewIdCustomSMS("FormatId", " WHERE FormatId< " & 100, "CustomSMSFormat", conReg, Nothing)


        ' The format is matched on name, report and the below-100 id range. If a match exists,
        ' nothing is inserted, so running this routine again adds no duplicates.
        If isExistingCustomSMS("CustomSMSFormat", "FormatName=" & strSQL(formatName) & " AND FormatId < " & 100 & " AND RptName=" & strSQL(rptName), Nothing) = False Then

            hshIn.Add("FormatId", formatIdBiometric)
            hshIn.Add("RptName", strSQL(rptName))
            hshIn.Add("FormatName", strSQL(formatName))

            ' The header is saved before the detail rows because every detail row carries its
            ' FormatId.
            saveRecords("CustomSMSFormat", hshIn, "", conReg, Nothing)

            ' dtDet only stages the detail rows in memory. Nothing reaches the database until the
            ' saveRecords loop at the end.
            Dim dtDet As New DataTable

            dtDet.Columns.Add("formatId", GetType(Integer))
            dtDet.Columns.Add("ContentsId", GetType(Integer))
            dtDet.Columns.Add("Contents")
            dtDet.Columns.Add("SlOrder", GetType(Integer))

            ' SlOrder gives the rows consecutive order numbers 1 to 13 in the order they are
            ' added.
            Dim SlOrder = 0

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 1
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "Dear Parent, Score sheet of your child"
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            ' Rows like this one set no Contents, so the column stays DBNull. Rows with literal
            ' text use ContentsId 1, 3, 4, 5, 6 and 7, and rows without text use 10, 32, 33, 11,
            ' 34, 35 and 36, alternating with them.
            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 10
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 3
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "for"
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 32
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 4
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "as follows:- "
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 33
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 11
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 5
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "Total:"
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 34
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 6
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "%:"
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 35
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 7
            dtDet.Rows(dtDet.Rows.Count - 1)("Contents") = "Grade:"
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1
            SlOrder = SlOrder + 1

            ' The last row receives SlOrder 13, and the counter is not advanced because the loop
            ' below reuses the variable as a row index.
            dtDet.Rows.Add()
            dtDet.Rows(dtDet.Rows.Count - 1)("formatId") = formatIdBiometric
            dtDet.Rows(dtDet.Rows.Count - 1)("ContentsId") = 36
            dtDet.Rows(dtDet.Rows.Count - 1)("SlOrder") = SlOrder + 1

            ' SlOrder now runs over row indexes 0 to 12. The stored order number comes from each
            ' row's SlOrder column, not from this loop variable.
            For SlOrder = 0 To dtDet.Rows.Count - 1
                ' A fresh Hashtable is needed for each row because Hashtable.Add throws when a key
                ' already exists.
                hshIn = New Hashtable
                hshIn.Add("FormatId", dtDet.Rows(SlOrder)("formatId"))
                hshIn.Add("ContentsId", dtDet.Rows(SlOrder)("ContentsId"))

                ' Text is passed through strSQL as in the lookup above, while rows without text
                ' are saved with DBNull.Value in Contents.
                If IsDBNull(dtDet.Rows(SlOrder)("Contents")) = False Then
                    hshIn.Add("Contents", strSQL(dtDet.Rows(SlOrder)("Contents")))
                Else
                    hshIn.Add("Contents", DBNull.Value)
                End If

                hshIn.Add("SlOrder", dtDet.Rows(SlOrder)("SlOrder"))
                saveRecords("CustomSMSFormatDet", hshIn, "", conReg, Nothing)
            Next

        End If
        ''#1 end CustomSMSFormat - Tool Mark Entry Report
    End Sub

    ''' <summary>
    ''' Registers the Avoid_Terminated_Students_without_MarkEntry parameter in conReg with the value
    ''' "False".
    ''' </summary>
    Private Sub version_1_0_87()
        parameterNewEntry("Avoid_Terminated_Students_without_MarkEntry", "False", "Avoid Terminated Students without Mark Entry", "U", "USA", conReg)
    End Sub
    ''' <summary>
    ''' Adds a nullable ToolId column to USAUserPower and to USAUploadMark in every year's database,
    ''' each linked to USAToolMaster.
    ''' </summary>
    Private Sub version_1_0_88()
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For i As Integer = 0 To dt.Rows.Count - 1
            If concurrentyear IsNot Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            If createNewField(concurrentyear, "USAUserPower", "ToolId", "long NULL", -1) Then
                setRelation("USAUserPower", "USAToolMaster", "ToolId", "ToolId", concurrentyear, "")
                If Err.Number <> 0 Then setErrorOut(Err.Number)
            End If

            ' The second table is handled independently, so it is still patched when the first
            ' field was not created.
            If createNewField(concurrentyear, "USAUploadMark", "ToolId", "long NULL", -1) Then
                setRelation("USAUploadMark", "USAToolMaster", "ToolId", "ToolId", concurrentyear, "")
                If Err.Number <> 0 Then setErrorOut(Err.Number)
            End If
        Next
    End Sub
    ''' <summary>
    ''' Registers the USA_Datewise_Locking parameter with value 0, then gives each year's
    ''' USAUserPowerFinal a LockDate column and creates the two final-option and final-tool tables.
    ''' </summary>
    Private Sub version_1_0_95()
        parameterNewEntry("USA_Datewise_Locking", 0, "", "P", "RALLEREL", conReg)

        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For i As Integer = 0 To dt.Rows.Count - 1
            If concurrentyear IsNot Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' The result of createNewField is ignored here because LockDate gets no relation.
            createNewField(concurrentyear, "USAUserPowerFinal", "LockDate", "Date NULL", -1)

            ' The option table must come first, because the tool table created next has a relation
            ' to USAUserPowerFinalOption.FinalOptionId.
            tableUSAUserPowerFinalOption(concurrentyear)
            tableUSAUserPowerFinalTool(concurrentyear)
        Next

    End Sub
    ''' <summary>
    ''' Creates USAUserPowerFinalOption on the given connection only if the table is missing, and
    ''' links FinalId and SubjectId to their master tables.
    ''' </summary>
    Private Sub tableUSAUserPowerFinalOption(con As OleDbConnection)
        If Not isTableExists("USAUserPowerFinalOption", con) Then
            strQry = " CREATE TABLE USAUserPowerFinalOption" & _
          " (  FinalOptionId long not null PRIMARY KEY , " & _
            " FinalId long not null , SubjectId long not null , " & _
            " Finalised char(1) not null , " & _
            " LockDate Date  null ) "
            ' Relations are added only when createNewTable returns True, so calls on a database
            ' that already has the table leave its relations alone.
            If createNewTable(strQry, con) Then
                setRelation("USAUserPowerFinalOption", "USAUserPowerFinal", "FinalId", "FinalId", con, "")
                setRelation("USAUserPowerFinalOption", "USASubjectMaster", "SubjectId", "SubjectId", con, "")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Creates USAUserPowerFinalTool on the given connection only if the table is missing, with
    ''' relations to USAUserPowerFinal, USAUserPowerFinalOption and USAToolMaster.
    ''' </summary>
    Private Sub tableUSAUserPowerFinalTool(con As OleDbConnection)
        If Not isTableExists("USAUserPowerFinalTool", con) Then
            ' FinalOptionId is the only nullable key, so a tool row can exist without an option
            ' row, while FinalId and ToolId are required.
            strQry = " CREATE TABLE USAUserPowerFinalTool" & _
          " (  FinalToolId long not null PRIMARY KEY , " & _
            " FinalId long not null ," & _
            " FinalOptionId long null ," & _
            " ToolId long not null , " & _
            " Finalised char(1) not null , " & _
            " LockDate Date  null ) "
            If createNewTable(strQry, con) Then
                setRelation("USAUserPowerFinalTool", "USAUserPowerFinal", "FinalId", "FinalId", con, "")
                setRelation("USAUserPowerFinalTool", "USAUserPowerFinalOption", "FinalOptionId", "FinalOptionId", con, "")
                setRelation("USAUserPowerFinalTool", "USAToolMaster", "ToolId", "ToolId", con, "")

            End If
        End If
    End Sub

    ''' <summary>
    ''' Adds a nullable AssessmentGradeId column to USACourseFinalAssessment in every year's
    ''' database and links it to USAGradeMaster.
    ''' </summary>
    Private Sub version_1_1_0_3()
        '1.1.0.3
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For i As Integer = 0 To dt.Rows.Count - 1
            If concurrentyear IsNot Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            If createNewField(concurrentyear, "USACourseFinalAssessment", "AssessmentGradeId", "long NULL", -1) Then
                ' The two columns have different names (AssessmentGradeId to GradeId), and the
                ' relation is given an explicit name rather than an empty one.
                setRelation("USACourseFinalAssessment", "USAGradeMaster", "AssessmentGradeId", "GradeId", concurrentyear, "FKUSACFAssMastAssessmentGradeId")
                If Err.Number <> 0 Then setErrorOut(Err.Number)
            End If
        Next
        '1.1.0.3
    End Sub

    ''' <summary>
    ''' Creates the trial sub-subject tables in every year's database, and creates the
    ''' tabulation-method table only for some years.
    ''' </summary>
    Private Sub version_1_1_0_27()
        '1.1.0.27
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)

        For i As Integer = 0 To dt.Rows.Count - 1
            If concurrentyear IsNot Nothing Then
                If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            End If

            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(dt.Rows(i)("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' tableUSATabulationMethod runs only for years whose Description compares greater than
            ' or equal to gls2019TabulationMethd. Earlier years skip it.
            If dt.Rows(i)("Description") >= gls2019TabulationMethd Then
                tableUSATabulationMethod(concurrentyear)
            End If

            '1.1.0.27
            tableUSACourseSubSubjectTrial(concurrentyear)
            ' The six table routines run in a fixed order on the same open connection for every
            ' year, whatever the Description check decided.
            tableUSASubSubjectTrialMarkEntry(concurrentyear)
            tableUSASubSubjectTrialEntryBy(concurrentyear)
            tableUSASubSubjectTrialMarkEntryDet(concurrentyear)
            tableUSACourseSubSubjectTrialTool(concurrentyear)
            tableUSASubSubjectToolMarkEntryDet(concurrentyear)

            '1.1.0.27

        Next

    End Sub
End Class
