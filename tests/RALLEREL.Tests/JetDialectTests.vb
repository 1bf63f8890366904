' The Jet dialect rules the program's queries rest on, through its own mdlDatabase functions
' (getDataTable, saveRecords, getParams/setParams, getNewId) on fresh data, the connections
' opened the way frmLogin opens them (getPath on winServer, Register.mdb, the year's database).
Imports Xunit

Public Class JetDialectTests
    ''' <summary>
    ''' xUnit makes a new instance for every test, so each test starts on fresh data with both
    ''' connections reopened against it.
    ''' </summary>
    Public Sub New()
        TestData.FreshData()
        gDataPath = getPath()
        ' An open OleDb connection refuses a new ConnectionString, so one left open by an earlier
        ' test is closed first.
        If conReg.State = ConnectionState.Open Then conReg.Close()
        conReg.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "Register.mdb;Persist Security Info=False"
        conReg.Open()
        If conSchool.State = ConnectionState.Open Then conSchool.Close()
        ' The year's file is named as frmPatch spells it; the file on disk differs in case.
        conSchool.ConnectionString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL1920.MDB;Persist Security Info=False"
        conSchool.Open()
    End Sub

    ''' <summary>
    ''' Hashtable values are SQL text, not typed values: the name goes through strSQL, a Nothing
    ''' guardian stays Nothing, and terminated is written as given, such as "True" or "CInt(True)".
    ''' The optional transaction is passed on so the row can be written inside it.
    ''' </summary>
    Private Sub AddStudent(no As Integer, name As String, gName As String, terminated As String, Optional tran As Object = Nothing)
        Dim h As New Hashtable
        h.Add("AdmissionNo", no)
        h.Add("Name", strSQL(name))
        h.Add("GName", If(gName Is Nothing, Nothing, strSQL(gName)))
        h.Add("TerminationStatus", terminated)
        saveRecords("Students", h, "", conSchool, tran)
    End Sub

    <Fact>
    Public Sub AmpersandAndIIfOverNull()
        AddStudent(1, "Ann", "Bob", "False")
        AddStudent(2, "Cid", Nothing, "False")
        Dim dt = getDataTable("SELECT AdmissionNo, Name & ' / ' & GName AS Both, IIf(IsNull(GName), 'none', GName) AS Guardian FROM Students ORDER BY AdmissionNo", conSchool)
        Assert.Equal("Ann / Bob", dt.Rows(0)("Both"))
        ' Jet's & treats Null as an empty string, so Cid with no guardian gives "Cid / " rather
        ' than Null.
        Assert.Equal("Cid / ", dt.Rows(1)("Both"))
        Assert.Equal("Bob", dt.Rows(0)("Guardian"))
        Assert.Equal("none", dt.Rows(1)("Guardian"))
    End Sub

    <Fact>
    Public Sub YesNoWrittenThreeWaysReadsBackTrue()
        AddStudent(1, "Ann", Nothing, "True")
        ' The same Yes/No column is set from a literal, from a Jet expression and, below, from a
        ' Boolean parameter.
        AddStudent(2, "Bob", Nothing, "CInt(True)")
        AddStudent(3, "Cid", Nothing, "False")
        Dim cmd As Object = conSchool.CreateCommand()
        ' OleDb parameters are positional: the ? marks are filled in the order the parameters are
        ' added, and their names are not matched.
        cmd.CommandText = "UPDATE Students SET TerminationStatus=? WHERE AdmissionNo=?"
        cmd.Parameters.AddWithValue("@TerminationStatus", True)
        cmd.Parameters.AddWithValue("@AdmissionNo", 3)
        cmd.ExecuteNonQuery()

        Dim dt = getDataTable("SELECT AdmissionNo, TerminationStatus FROM Students ORDER BY AdmissionNo", conSchool)
        Assert.Equal(GetType(Boolean), dt.Columns("TerminationStatus").DataType)
        For Each row As DataRow In dt.Rows
            Assert.True(CBool(row("TerminationStatus")))
        Next
        Assert.Equal(3, dt.Rows.Count)
        ' Jet stores True as -1, so both comparisons hold for all three rows.
        Assert.Equal(3, getDataTable("SELECT COUNT(*) FROM Students WHERE TerminationStatus = -1 AND TerminationStatus = True", conSchool).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub DateLiteralsComparedWithStoredDates()
        Dim h As New Hashtable
        h.Add("AdmissionNo", 7)
        ' Both the sqlDate literal and #03/05/2010# must mean 5 March 2010 for the WHERE below to
        ' find the row, so Jet reads # literals month first.
        h.Add("DOB", sqlDate(New Date(2010, 3, 5)))
        h.Add("AdmissionDate", "#06/01/2019#")
        saveRecords("StudentRegister", h, "", conReg)

        Dim dt = getDataTable("SELECT AdmissionNo, DOB FROM StudentRegister WHERE DOB = #03/05/2010# AND AdmissionDate >= " & sqlDate(New Date(2019, 6, 1)), conReg)
        Assert.Equal(1, dt.Rows.Count)
        Assert.Equal(New Date(2010, 3, 5), dt.Rows(0)("DOB"))
        ' #7/1/2019# is 1 July 2019, which falls in the year described as 2019-2020.
        Assert.Equal("2019-2020", getDataTable("SELECT Description FROM AcademicYear WHERE StartDate <= #7/1/2019# AND EndDate >= #7/1/2019#", conReg).Rows(0)(0))
    End Sub

    <Fact>
    Public Sub TopAndPositionalParameters()
        ' The parameter is created with "a", overwritten with "b" and read back.
        parameterNewEntry("JETTEST", "a", "dialect test", "U", "RALLEREL", conReg)
        setParams("JETTEST", "b", conReg)
        Assert.Equal("b", getParams("JETTEST", conReg))

        ' TOP 2 with the descending id order gives the two latest years, newest first.
        Dim dt = getDataTable("SELECT TOP 2 Description FROM AcademicYear ORDER BY AcademicYearID DESC", conReg)
        Assert.Equal(2, dt.Rows.Count)
        Assert.Equal("2020-2021", dt.Rows(0)("Description"))
    End Sub

    <Fact>
    Public Sub RolledBackTransactionLeavesNoRow()
        ' On the empty table getNewId returns 1.
        Assert.Equal(1, getNewId("AdmissionNo", "Students"))
        Dim tran = conSchool.BeginTransaction()
        AddStudent(5, "Ann", Nothing, "False", tran)
        ' Given the transaction, getNewId sees the uncommitted row 5 and returns 6. OleDb also
        ' requires commands on a connection with a pending transaction to carry that transaction.
        Assert.Equal(6, getNewId("AdmissionNo", "Students", conSchool, tran))
        tran.Rollback()
        ' After the rollback the row is gone and the next id is 1 again.
        Assert.Equal(1, getNewId("AdmissionNo", "Students"))
    End Sub

    <Fact>
    Public Sub JetDdlAndTypedValues()
        Dim cmd As Object = conSchool.CreateCommand()
        cmd.CommandText = "CREATE TABLE JetTypes (Id COUNTER, L LONG NOT NULL, S SHORT, B BYTE, F YESNO, C CURRENCY, D DOUBLE, T TEXT(20), M MEMO, W DATETIME)"
        cmd.ExecuteNonQuery()
        ' Jet accepts the type in lower case and an explicit NULL on ADD COLUMN.
        cmd.CommandText = "ALTER TABLE JetTypes ADD COLUMN X long NULL"
        cmd.ExecuteNonQuery()
        Dim h As New Hashtable
        h.Add("L", 1) : h.Add("S", 2) : h.Add("B", 3) : h.Add("F", "True") : h.Add("C", 4.5)
        h.Add("D", 6.25) : h.Add("T", "'t'") : h.Add("M", "'m'") : h.Add("W", sqlDate(New Date(2020, 1, 2)))
        saveRecords("JetTypes", h, "", conSchool)

        Dim row = getDataTable("SELECT * FROM JetTypes", conSchool).Rows(0)
        ' COUNTER numbers the first row 1, and LONG, SHORT and BYTE read back as Integer, Short
        ' and Byte.
        Assert.Equal(1, row("Id"))
        Assert.IsType(Of Integer)(row("L"))
        Assert.IsType(Of Short)(row("S"))
        Assert.IsType(Of Byte)(row("B"))
        Assert.Equal(True, row("F"))
        ' CURRENCY reads back as Decimal, and the added column X, left unset, reads back as
        ' DBNull.
        Assert.Equal(4.5D, row("C"))
        Assert.Equal(6.25, row("D"))
        Assert.Equal("m", row("M"))
        Assert.Equal(New Date(2020, 1, 2), row("W"))
        Assert.Equal(DBNull.Value, row("X"))

        ' isTableExists (frmPatch) relies on this query failing for a missing table.
        Dim ex = Assert.ThrowsAny(Of Exception)(Sub() getDataTable("SELECT 1 FROM NoSuchTable WHERE 1=2", conSchool))
        ' The exception type is checked by its full name, so the provider's own error is required.
        Assert.Equal("System.Data.OleDb.OleDbException", ex.GetType().FullName)
    End Sub

    <Fact>
    Public Sub PatchRunsAgainOverItsOwnTablesAndIndexes()
        ' StartPatched ran the patch once; mnuPatch's second run meets every table, column and index it makes.
        StartPatched()
        Dim menu = Global.RALLEREL.My.MyProject.Forms.MainMenu
        menu.Show()
        ' The patch form is reached through the menu item, as a user reaches it, and is then found
        ' among the open forms.
        menu.mnuPatch.PerformClick()
        Dim patch = Application.OpenForms.OfType(Of frmPatch).Single()
        patch.btnPatch.PerformClick()
        ' Only the completion message was shown, so no step of the second run reported a failure.
        Assert.Equal({"Patch execution completed Successfully"}, Messages)
        ' The second run must leave USAPartMaster with three rows.
        Assert.Equal(3, getDataTable("SELECT PartId FROM USAPartMaster", conSchool, Nothing).Rows.Count)
        menu.Close()
    End Sub

    <Fact>
    Public Sub ReportCardReadsStudentRegisterOfRegisterMdb()
        ' frmTermReportCard reads StudentRegister of Register.mdb from the year's database as Jet
        ' does: [<path>Register.mdb;pwd=...].studentRegister.
        Exec("INSERT INTO Courses (CourseID, Description) VALUES (?,?)", 1, "X")
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description) VALUES (?,?,?)", 1, 1, "A")
        Exec("INSERT INTO Relations (RelationID, Description) VALUES (?,?)", 1, "Father")
        Exec("INSERT INTO Students (AdmissionNo, Name, CourseID, DivisionID, GRelationID) VALUES (?,?,?,?,?)", 5, "Ann", 1, 1, 1)
        saveRecords("StudentRegister", New Hashtable From {{"AdmissionNo", 5}, {"MotherName", "'Mary'"}, {"FatherName", "'Joe'"}, {"DOB", sqlDate(New Date(2010, 3, 5))}}, "", conReg)
        Dim f As New frmTermReportCard
        Dim flags = Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance
        ' The private fields are set directly. dbStudentstr names the StudentRegister table of
        ' Register.mdb in Jet's bracketed external-database form, and strSelCont picks admission
        ' number 5.
        GetType(frmTermReportCard).GetField("dbStudentstr", flags).SetValue(f, "[" & gDataPath & "Register.mdb;pwd=x].studentRegister")
        GetType(frmTermReportCard).GetField("strSelCont", flags).SetValue(f, "5")
        ' getStudentDetails is private, so it is invoked by reflection. Its result is read from
        ' the private dtStudentPersonalDetails table, which joins Name from Students with the
        ' parents and DOB from Register.mdb.
        GetType(frmTermReportCard).GetMethod("getStudentDetails", flags).Invoke(f, Nothing)
        Dim row = CType(GetType(frmTermReportCard).GetField("dtStudentPersonalDetails", flags).GetValue(f), DataTable).Rows(0)
        Assert.Equal({"Ann", "Mary", "Joe"}, {row("Name"), row("MotherName"), row("FatherName")})
        Assert.Equal(New Date(2010, 3, 5), row("DOB"))
    End Sub

    <Fact>
    Public Sub TextWithoutCaseMemoAsWrittenCurrencySumsAsDecimal()
        AddStudent(1, "anu", "X", "False")
        AddStudent(2, "Anu", "x", "False")
        ' Text comparison ignores case, so "anu" and "Anu" form one group.
        Assert.Equal(1, getDataTable("SELECT Name FROM Students GROUP BY Name", conSchool).Rows.Count)
        ' Each of the two rows joins both rows on Name, giving 2 × 2 = 4, and IN ('ANU') and LIKE
        ' 'x' also match regardless of case.
        Assert.Equal(4, getDataTable("SELECT S.Name FROM Students S INNER JOIN Students T ON S.Name = T.Name WHERE T.Name IN ('ANU') AND S.GName LIKE 'x'", conSchool).Rows.Count)
        parameterNewEntry("JETMEMO", "0123", "dialect test", "U", "RALLEREL", conReg)
        ' The value comes back as written, with its leading zero.
        Assert.Equal("0123", getParams("JETMEMO", conReg))
        Exec("INSERT INTO StudentParentDetails (AdmissionNo, FatherIncome) VALUES (?,?)", 1, 1000.25D)
        ' SUM over a CURRENCY column returns the exact Decimal 1000.25.
        Assert.Equal(1000.25D, getDataTable("SELECT SUM(FatherIncome) AS Total FROM StudentParentDetails", conSchool).Rows(0)("Total"))
    End Sub

    <Fact>
    Public Sub UpdateThroughANestedJoinChangesOnlyItsRows()
        ' The changed table sits inside a join in parentheses (frmDeleteMarkEntry's DELETEs are built the same way).
        Exec("INSERT INTO Courses (CourseID, Description) VALUES (?,?)", 1, "X")
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description) VALUES (?,?,?)", 1, 1, "A")
        Exec("INSERT INTO Divisions (DivisionID, CourseID, Description) VALUES (?,?,?)", 2, 1, "B")
        Exec("INSERT INTO Students (AdmissionNo, Name, CourseID, DivisionID) VALUES (?,?,?,?)", 1, "Ann", 1, 1)
        Exec("INSERT INTO Students (AdmissionNo, Name, CourseID, DivisionID) VALUES (?,?,?,?)", 2, "Bob", 1, 2)
        Const joins = "Courses INNER JOIN (Divisions INNER JOIN Students ON Divisions.DivisionID = Students.DivisionID) ON Courses.CourseID = Divisions.CourseID"
        ' Jet updates through the nested join, and only Ann, in division A, is renamed.
        Exec("UPDATE " & joins & " SET Students.Name = 'Cid' WHERE Divisions.Description = 'A'")
        Assert.Equal({"Cid", "Bob"}, getDataTable("SELECT Name FROM Students ORDER BY AdmissionNo", conSchool).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Name"))).ToArray())
    End Sub
End Class
