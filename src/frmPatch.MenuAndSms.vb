' Adds menu and form entries, a report setting and a message template to the databases as upgrade
' steps, each in its own version-named Sub of frmPatch. version_1_0_51 reads every academic year
' from conReg, reopens the shared concurrentyear connection on that year's database file, and
' inside that loop passes addAppObjects a fixed tree of ids, levels, sort orders and parent ids.
' version_1_0_60 uses the two private helpers at the end: getNewIdCustomSMS picks the next
' FormatId and isExistingCustomSMS skips the insert when the format is already stored. The Subs
' use strQry, dt, conReg and concurrentyear without declaring them, and they work on conReg with
' no transaction.
Imports System.Data.OleDb

Partial Public Class frmPatch
    Inherits Form

#Region "Version [1.0.51]"

    ''' <summary>
    ''' Runs the whole menu and form registration once for each academic year row, so a database
    ''' with N years makes N passes over the same addAppObjects calls.
    ''' </summary>
    Private Sub version_1_0_51()
		' Newest year first, because of the descending sort on AcademicYearID; Description is the
		' column that names each year's database file below.
		strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
		dt = New DataTable
		dt = getDataTable(strQry, conReg, Nothing)
		' With no AcademicYear rows the loop body never runs and nothing is registered.
		For i As Integer = 0 To dt.Rows.Count - 1
			' The connection is closed before it is given a new connection string, because
			' ConnectionString cannot be changed while an OleDb connection is open; the Nothing
			' check avoids calling State on an unset connection.
			If Not concurrentyear Is Nothing Then
				If concurrentyear.State = ConnectionState.Open Then
					concurrentyear.Close()
				End If
			End If
			' The file name is gDataPath, then "SCHOOL", then getConShort applied to the year's
			' Description, then ".mdb", so each pass opens a different year's Jet database.
			strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
					 gDataPath & "SCHOOL" & getConShort(dt.Rows(i).Item("Description")) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
			' Open throws if the file for that year is missing, which ends the whole Sub partway
			' through the years.
			concurrentyear.ConnectionString = strQry
			concurrentyear.Open()

			' Arguments follow a fixed pattern: id, caption, object name, level, the string
			' "RALLEREL", an order number, the connection and a parent id. Top-level entries such
			' as 50001 pass level 0 and parent 0, and their children pass the parent's id, here
			' 50001.
			addAppObjects(50001, "Entries", "MNUENTRIES", 0, "RALLEREL", 10, conReg, 0)
			addAppObjects(50002, "Assessment Mark Entry", "MNUASSESSMENTMARKENTRY", 1, "RALLEREL", 20, conReg, 50001)
			addAppObjects(50003, "Tool Mark Entry", "MNUTOOLMARKENTRY", 1, "RALLEREL", 30, conReg, 50001)
			addAppObjects(50004, "Criteria Mark Entry", "MNUCRITERIAMARKENTRY", 1, "RALLEREL", 40, conReg, 50001)
			addAppObjects(50005, "Remarks Entry", "MNUREMARKSENTRY", 1, "RALLEREL", 50, conReg, 50001)
			addAppObjects(50006, "Attendance Entry", "MNUATTENDANCEENTRY", 1, "RALLEREL", 60, conReg, 50001)
			addAppObjects(50007, "Assessment Merge", "MNUASSESSMENTMERGE", 1, "RALLEREL", 70, conReg, 50001)
			addAppObjects(50008, "Import Students Attendance", "MNUIMPORTSTUDENTSATTENDANCE", 1, "RALLEREL", 80, conReg, 50001)
			addAppObjects(50009, "Periodic Assessment Conversion", "MNUPERIODICASSESSMENTCONVERSION", 1, "RALLEREL", 90, conReg, 50001)
			addAppObjects(50010, "Termly Conversion", "MNUTERMLYCONVERSION", 1, "RALLEREL", 100, conReg, 50001)

			' Second top-level entry, order 110, after the Entries group whose children use 20 to
			' 100.
			addAppObjects(50011, "Reports", "MNUREPORTS", 0, "RALLEREL", 110, conReg, 0)

			' Level-1 group under 50011, and its level-2 children 50013 to 50016 name 50012 as
			' their parent, giving a three-level tree: Reports, Settings Reports, report item.
			addAppObjects(50012, "Settings Reports", "MNUSETTINGSREPORTS", 1, "RALLEREL", 120, conReg, 50011)
			addAppObjects(50013, "Course Subject Assessment Report", "MNUCOURSESUBJECTASSESSMENTREPORT", 2, "RALLEREL", 130, conReg, 50012)
			addAppObjects(50014, "Student Options Report", "MNUSTUDENTOPTIONSREPORT", 2, "RALLEREL", 140, conReg, 50012)
			addAppObjects(50015, "Termly Conversion Settings Report", "MNUTERMLYCONVERSIONSETTINGSREPORT", 2, "RALLEREL", 150, conReg, 50012)
			addAppObjects(50016, "Userwise MarkEntry Allotment Report", "MNUUSERWISEMARKENTRYALLOTMENTREPORT", 2, "RALLEREL", 160, conReg, 50012)

			addAppObjects(50017, "Mark Entry Report", "MNUMARKENTRYREPORT", 1, "RALLEREL", 170, conReg, 50011)
			addAppObjects(50018, "Assessment Mark Entry Report", "MNUASSESSMENTMARKENTRYREPORT", 2, "RALLEREL", 180, conReg, 50017)
			addAppObjects(50019, "Co-Scholastic Assessment Mark Entry Report", "MNUCOSCHOLASTICASSESSMENTMARKENTRYREPORT", 2, "RALLEREL", 190, conReg, 50017)
			addAppObjects(50020, "Tool Mark Entry Report", "MNUTOOLMARKENTRYREPORT", 2, "RALLEREL", 200, conReg, 50017)
			addAppObjects(50021, "Criteria Mark Entry Report", "MNUCRITERIAMARKENTRYREPORT", 2, "RALLEREL", 210, conReg, 50017)
			addAppObjects(50022, "Mark Entry Missing Report", "MNUMARKENTRYMISSINGREPORT", 2, "RALLEREL", 220, conReg, 50017)
			addAppObjects(50023, "Periodic Assessment Report", "MNUPERIODICASSESSMENTREPORT", 2, "RALLEREL", 230, conReg, 50017)
			addAppObjects(50024, "Term Report - Promotion Based", "MNUTERMREPORTPROMOTIONBASED", 2, "RALLEREL", 240, conReg, 50017)
			addAppObjects(50025, "Term Report - Detailed", "MNUTERMREPORTDETAILED", 2, "RALLEREL", 250, conReg, 50017)
			addAppObjects(50026, "Overall Report", "MNUOVERALLREPORT", 2, "RALLEREL", 260, conReg, 50017)
			addAppObjects(50027, "Tabulation Analysis", "MNUTABULATIONANALYSIS", 2, "RALLEREL", 270, conReg, 50017)
			addAppObjects(50028, "Grade Count Report", "MNUGRADECOUNTREPORT", 2, "RALLEREL", 280, conReg, 50017)

			addAppObjects(50029, "Report Cards", "MNUREPORTCARDS", 1, "RALLEREL", 290, conReg, 50011)
			addAppObjects(50030, "Assessment Report Card", "MNUASSESSMENTREPORTCARD", 2, "RALLEREL", 300, conReg, 50029)
			addAppObjects(50031, "Periodic Assessment Report Card", "MNUPERIODICASSESSMENTREPORTCARD", 2, "RALLEREL", 310, conReg, 50029)
			addAppObjects(50032, "Term Report Card", "MNUTERMREPORTCARD", 2, "RALLEREL", 320, conReg, 50029)
			addAppObjects(50033, "Final Report Card", "MNUFINALREPORTCARD", 2, "RALLEREL", 330, conReg, 50029)
			addAppObjects(50034, "Final Report Card - Exact Format", "MNUFINALREPORTCARDEXACTFORMAT", 2, "RALLEREL", 340, conReg, 50029)

			' Graph entries hang under 50035; 50066 and 50068 added later take orders 390 and 400,
			' after 50038's 380.
			addAppObjects(50035, "Graphs", "MNUGRAPHS", 1, "RALLEREL", 350, conReg, 50011)
			addAppObjects(50036, "Division wise Analysis Graph", "MNUDIVISIONWISEANALYSISGRAPH", 2, "RALLEREL", 360, conReg, 50035)
			addAppObjects(50037, "Student wise Analysis Graph", "MNUSTUDENTWISEANALYSISGRAPH", 2, "RALLEREL", 370, conReg, 50035)
			addAppObjects(50038, "Staff Performance Graph", "MNUSTAFFPERFORMANCEGRAPH", 2, "RALLEREL", 380, conReg, 50035)

			' Level-1 item under 50011 with no children of its own.
			addAppObjects(50039, "CBSE Excel Upload Sheet - Class X", "MNUCBSEEXCELUPLOADSHEETCLASSX", 1, "RALLEREL", 390, conReg, 50011)

			addAppObjects(50040, "Masters", "MNUMASTERS", 0, "RALLEREL", 400, conReg, 0)

			addAppObjects(50041, "Assessment Type", "MNUASSESSMENTTYPE", 1, "RALLEREL", 410, conReg, 50040)
			addAppObjects(50042, "Assessment", "MNUASSESSMENT", 1, "RALLEREL", 420, conReg, 50040)
			addAppObjects(50043, "Assessment Tool", "MNUASSESSMENTTOOL", 1, "RALLEREL", 430, conReg, 50040)
			addAppObjects(50044, "Assessment Criteria", "MNUASSESSMENTCRITERIA", 1, "RALLEREL", 440, conReg, 50040)
			addAppObjects(50045, "Grading Scale", "MNUGRADINGSCALE", 1, "RALLEREL", 450, conReg, 50040)
			addAppObjects(50046, "Grade", "MNUGRADE", 1, "RALLEREL", 460, conReg, 50040)
			addAppObjects(50047, "Subject", "MNUSUBJECT", 1, "RALLEREL", 470, conReg, 50040)
			addAppObjects(50048, "Remarks", "MNUREMARKS", 1, "RALLEREL", 480, conReg, 50040)
			addAppObjects(50049, "Periodic Assessment Group", "MNUPERIODICASSESSMENTGROUP", 1, "RALLEREL", 490, conReg, 50040)

			addAppObjects(50050, "Settings", "MNUSETTINGS", 0, "RALLEREL", 500, conReg, 0)

			addAppObjects(50051, "Course Part", "MNUCOURSEPART", 1, "RALLEREL", 510, conReg, 50050)
			addAppObjects(50052, "Course Subject", "MNUCOURSESUBJECT", 1, "RALLEREL", 520, conReg, 50050)
			addAppObjects(50053, "Course Subject Assessment Type", "MNUCOURSESUBJECTASSESSMENTTYPE", 1, "RALLEREL", 530, conReg, 50050)
			addAppObjects(50054, "Course Subject Assessment", "MNUCOURSESUBJECTASSESSMENT", 1, "RALLEREL", 540, conReg, 50050)
			addAppObjects(50055, "Course Subject Tool", "MNUCOURSESUBJECTTOOL", 1, "RALLEREL", 550, conReg, 50050)
			addAppObjects(50056, "Course Subject Criteria", "MNUCOURSESUBJECTCRITERIA", 1, "RALLEREL", 560, conReg, 50050)
			addAppObjects(50057, "Set Student Optional", "MNUSETSTUDENTOPTIONAL", 1, "RALLEREL", 570, conReg, 50050)
			addAppObjects(50058, "Periodic Assessment Conversion Settings", "MNUPERIODICASSESSMENTCONVERSIONSETTINGS", 1, "RALLEREL", 580, conReg, 50050)
			addAppObjects(50059, "Termly Conversion Settings", "MNUTERMLYCONVERSIONSETTINGS", 1, "RALLEREL", 590, conReg, 50050)

			' Entries from here on were added after the first block, so their ids continue from
			' 50060 while their order numbers slot them among earlier siblings.
			addAppObjects(50060, "Yearly Overall Report", "MNUYEARLYOVERALLREPORT", 2, "RALLEREL", 600, conReg, 50017)
			addAppObjects(50061, "Promotion List", "MNUPROMOTIONLIST", 2, "RALLEREL", 391, conReg, 50011)


			addAppObjects(50062, "Remarks Entry Report", "MNUREMARKSENTRYREPORT", 2, "RALLEREL", 221, conReg, 50017)

			' Order 101 puts this entry right after Termly Conversion's 100 among the children of
			' 50001.
			addAppObjects(50063, "Generate Points To Set Division", "MNUGENERATEPOINTSTOSETDIVISION", 1, "RALLEREL", 101, conReg, 50001)

			' Order 71 falls between Assessment Merge (70) and Import Students Attendance (80)
			' under the same parent 50001. The id 50064 is skipped here and registered in
			' version_1_0_63.
			addAppObjects(50065, "Assessment Tool Merge", "MNUASSESSMENTTOOLMERGE", 1, "RALLEREL", 71, conReg, 50001)
			addAppObjects(50066, "Student Performance Graph", "MNUSTUDENTPERFORMANCEGRAPH", 2, "RALLEREL", 390, conReg, 50035)
			addAppObjects(50067, "Generate Student Details", "MNUGENERATESTUDENTDETAILS", 1, "RALLEREL", 380, conReg, 50011)
			addAppObjects(50068, "History Graph", "MNUHISTORYGRAPH", 2, "RALLEREL", 400, conReg, 50035)
			addAppObjects(50069, "Absentees Report", "MNUABSENTEESREPORT", 2, "RALLEREL", 610, conReg, 50017)
			addAppObjects(50070, "Set Assessment Type Order", "MNUSETASSESSMENTTYPEORDER", 1, "RALLEREL", 531, conReg, 50050)
			addAppObjects(50071, "Set Assessment Order", "MNUSETASSESSMENTORDER", 1, "RALLEREL", 541, conReg, 50050)
			' Sub Subject is a level-1 group under Entries with order 43; its children 50073 to
			' 50075 restart their orders at 10, 20 and 30 under parent 50072.
			addAppObjects(50072, "Sub Subject", "MNUSUBSUBJECT", 1, "RALLEREL", 43, conReg, 50001)
			addAppObjects(50073, "Sub Subject Mark Entry", "MNUSUBSUBJECTMARKENTRY", 2, "RALLEREL", 10, conReg, 50072)
			addAppObjects(50074, "Sub Subject Conversion", "MNUSUBSUBJECTCONVERSION", 2, "RALLEREL", 20, conReg, 50072)
			addAppObjects(50075, "Sub Subject Tool Mark Entry", "MNUSUBSUBJECTTOOLMARKENTRY", 2, "RALLEREL", 30, conReg, 50072)
			addAppObjects(50076, "Course Subject Tool Report", "MNUCOURSESUBJECTTOOLREPORT", 2, "RALLEREL", 133, conReg, 50012)
			addAppObjects(50077, "Sub Subject Reports", "MNUSUBSUBJECTREPORTS", 1, "RALLEREL", 123, conReg, 50011)
			addAppObjects(50078, "Course Sub Subject Report", "MNUCOURSESUBSUBJECTREPORT", 2, "RALLEREL", 10, conReg, 50077)
			addAppObjects(50079, "Course Sub Subject Tool Report", "MNUCOURSESUBSUBJECTTOOLREPORT", 2, "RALLEREL", 20, conReg, 50077)
			addAppObjects(50080, "Sub Subject Settings", "MNUSUBSUBJECTSETTINGS", 1, "RALLEREL", 545, conReg, 50050)
			addAppObjects(50081, "Course Sub Subject", "MNUCOURSESUBSUBJECT", 2, "RALLEREL", 10, conReg, 50080)
			addAppObjects(50082, "Set Sub Subject Order", "MNUSETSUBSUBJECTORDER", 2, "RALLEREL", 20, conReg, 50080)
			addAppObjects(50083, "Course Sub Subject Tool", "MNUCOURSESUBSUBJECTTOOL", 2, "RALLEREL", 30, conReg, 50080)
			addAppObjects(50084, "Sub Subject Mark Entry Report", "MNUSUBSUBJECTMARKENTRYREPORT", 2, "RALLEREL", 30, conReg, 50077)
			addAppObjects(50085, "Sub Subject Tool Mark Entry Report", "MNUSUBSUBJECTTOOLMARKENTRYREPORT", 2, "RALLEREL", 40, conReg, 50077)
			addAppObjects(50086, "Userwise Sub Subject Allotment Report", "MNUUSERWISESUBSUBJECTALLOTMENTREPORT", 2, "RALLEREL", 50, conReg, 50077)
			addAppObjects(50087, "Course Promotion Settings", "MNUCOURSEPROMOTIONSETTINGS", 1, "RALLEREL", 600, conReg, 50050)
			addAppObjects(50088, "Rank Generation", "MNURANKGENERATION", 1, "RALLEREL", 110, conReg, 50001)
			addAppObjects(50089, "Online Mark Entry Upload -  Report", "MNUONLINEMARKENTRYUPLOADREPORT", 2, "RALLEREL", 620, conReg, 50017)

			' Form Level
			addAppObjects(55001, "Assessment Mark Entry", "FRMASSESSMENTMARKENTRY", 3, "RALLEREL", 1010, conReg, 50002)
			' Form-level entries use level 3 and ids from 55001, and each names its matching menu
			' entry as parent, for example 55002 under 50003 (Tool Mark Entry).
			addAppObjects(55002, "Tool Mark Entry", "FRMTOOLMARKENTRY", 3, "RALLEREL", 1020, conReg, 50003)
			addAppObjects(55003, "Criteria Mark Entry", "FRMCRITERIAMARKENTRY", 3, "RALLEREL", 1030, conReg, 50004)
			addAppObjects(55004, "Remarks Entry", "FRMREMARKSENTRY", 3, "RALLEREL", 1040, conReg, 50005)
			addAppObjects(55005, "Attendance Entry", "FRMATTENDANCEENTRY", 3, "RALLEREL", 1050, conReg, 50006)
			addAppObjects(55006, "Assessment Merge", "FRMASSESSMENTMERGE", 3, "RALLEREL", 1060, conReg, 50007)
			addAppObjects(55007, "Import Students Attendance", "FRMIMPORTSTUDENTSATTENDANCE", 3, "RALLEREL", 1070, conReg, 50008)
			addAppObjects(55008, "Periodic Assessment Conversion", "FRMPERIODICASSESSMENTCONVERSION", 3, "RALLEREL", 1080, conReg, 50009)
			addAppObjects(55009, "Termly Conversion", "FRMTERMLYCONVERSION", 3, "RALLEREL", 1090, conReg, 50010)

			addAppObjects(55010, "Assessment Type", "FRMASSESSMENTTYPE", 3, "RALLEREL", 1100, conReg, 50041)
			addAppObjects(55011, "Assessment", "FRMASSESSMENT", 3, "RALLEREL", 1110, conReg, 50042)
			addAppObjects(55012, "Assessment Tool", "FRMASSESSMENTTOOL", 3, "RALLEREL", 1120, conReg, 50043)
			addAppObjects(55013, "Assessment Criteria", "FRMASSESSMENTCRITERIA", 3, "RALLEREL", 1130, conReg, 50044)
			addAppObjects(55014, "Grading Scale", "FRMGRADINGSCALE", 3, "RALLEREL", 1140, conReg, 50045)
			addAppObjects(55015, "Grade", "FRMGRADE", 3, "RALLEREL", 1150, conReg, 50046)
			addAppObjects(55016, "Subject", "FRMSUBJECT", 3, "RALLEREL", 1160, conReg, 50047)
			addAppObjects(55017, "Remarks", "FRMREMARKS", 3, "RALLEREL", 1170, conReg, 50048)
			addAppObjects(55018, "Periodic Assessment Group", "FRMPERIODICASSESSMENTGROUP", 3, "RALLEREL", 1180, conReg, 50049)


			addAppObjects(55019, "Course Part", "FRMCOURSEPART", 3, "RALLEREL", 1190, conReg, 50051)
			addAppObjects(55020, "Course Subject", "FRMCOURSESUBJECT", 3, "RALLEREL", 1200, conReg, 50052)
			addAppObjects(55021, "Course Subject Assessment Type", "FRMCOURSESUBJECTASSESSMENTTYPE", 3, "RALLEREL", 1210, conReg, 50053)
			addAppObjects(55022, "Course Subject Assessment", "FRMCOURSESUBJECTASSESSMENT", 3, "RALLEREL", 1220, conReg, 50054)
			addAppObjects(55023, "Course Subject Tool", "FRMCOURSESUBJECTTOOL", 3, "RALLEREL", 1230, conReg, 50055)
			addAppObjects(55024, "Course Subject Criteria", "FRMCOURSESUBJECTCRITERIA", 3, "RALLEREL", 1240, conReg, 50056)

			addAppObjects(55026, "Periodic Assessment Conversion Settings", "FRMPERIODICASSESSMENTCONVERSIONSETTINGS", 3, "RALLEREL", 1260, conReg, 50058)
			addAppObjects(55027, "Termly Conversion Settings", "FRMTERMLYCONVERSIONSETTINGS", 3, "RALLEREL", 1270, conReg, 50059)

			' The ids jump to 55500 for the forms added later; their order numbers, such as 1211
			' and 1221, place them beside the earlier forms' 1210 and 1220.
			addAppObjects(55500, "Generate Points To Set Division", "FRMGENERATEPOINTS", 3, "RALLEREL", 1280, conReg, 50063)
			addAppObjects(60000, "", "", 3, "RALLEREL", 1290, conReg, 50063)

			addAppObjects(55501, "Assessment Tool Merge", "FRMASSESSMENTTOOLMERGE", 3, "RALLEREL", 1300, conReg, 50065)
			addAppObjects(55502, "Set Assessment Type Order", "FRMSETASSESSMENTTYPEORDER", 3, "RALLEREL", 1211, conReg, 50070)
			addAppObjects(55503, "Set Assessment Order", "FRMSETASSESSMENTORDER", 3, "RALLEREL", 1221, conReg, 50071)
			addAppObjects(55504, "Sub Subject Mark Entry", "FRMSUBSUBJECTMARKENTRY", 3, "RALLEREL", 1033, conReg, 50073)
			addAppObjects(55505, "Sub Subject Conversion", "FRMSUBSUBJECTCONVERSION", 3, "RALLEREL", 1035, conReg, 50074)
			addAppObjects(55506, "Sub Subject Tool Mark Entry", "FRMSUBSUBJECTTOOLMARKENTRY", 3, "RALLEREL", 1037, conReg, 50075)
			addAppObjects(55507, "Course Sub Subject", "FRMCOURSESUBSUBJECT", 3, "RALLEREL", 1223, conReg, 50081)
			addAppObjects(55508, "Set Sub Subject Order", "FRMSETSUBSUBJECTORDER", 3, "RALLEREL", 1225, conReg, 50082)
			addAppObjects(55509, "Course Sub Subject Tool", "FRMCOURSESUBSUBJECTTOOL", 3, "RALLEREL", 1227, conReg, 50083)
			addAppObjects(55510, "Course Promotion Settings", "FRMCOURSEPROMOTIONSETTINGS", 3, "RALLEREL", 1280, conReg, 50087)
			addAppObjects(55511, "Rank Generation", "FRMRANKGENERATION", 3, "RALLEREL", 1290, conReg, 50088)
		Next
	End Sub

#End Region


#Region "Version [1.0.57]"

    ''' <summary>
    ''' Adds one parameter, SHOW_REMARKS with value "True", through parameterNewEntry on conReg; any
    ''' duplicate check is up to that helper.
    ''' </summary>
    Private Sub version_1_0_57()
        parameterNewEntry("SHOW_REMARKS", "True", "Show Remarks Column in Report Card", "U", "USA", conReg)
    End Sub

#End Region

#Region "Version [1.0.60]"

    ''' <summary>
    ''' Creates the "Tabulation Analysis" message format for frmGeneralTabulationRpt, with its
    ''' header and six detail parts, only when no matching format exists below id 100.
    ''' </summary>
    Private Sub version_1_0_60()
		'Add New Format

		Dim htTabulation As New Hashtable
		Dim rptName As String = "frmGeneralTabulationRpt"
		Dim formatName As String = "Tabulation Analysis"
		' The id is computed before the existence check, so it is worked out even when nothing is
		' inserted. The where text starts with a space because the helper appends it directly
		' after the table name; if formats 1 to 7 exist below 100, id is 8.
		Dim id As Long = getNewIdCustomSMS("FormatId", " WHERE FormatId< " & 100, "CustomSMSFormat", conReg, Nothing)
		' The match needs all three of name, FormatId below 100 and RptName, so a format with the
		' same name but another report name does not stop the insert.
		If isExistingCustomSMS("CustomSMSFormat", "FormatName=" & strSQL(formatName) & " AND FormatId < " & 100 & " AND RptName=" & strSQL(rptName), Nothing) = False Then
			' FormatId goes into the hashtable as a number, while the text columns pass through
			' strSQL.
			htTabulation.Add("FormatId", id)
			htTabulation.Add("RptName", strSQL(rptName))
			htTabulation.Add("FormatName", strSQL(formatName))
			saveRecords("CustomSMSFormat", htTabulation, "", conReg, Nothing)

			' A local DataTable stages the detail rows so that one loop below can save them all.
			Dim dt As New DataTable
			dt.Columns.Add("formatId", GetType(Integer))
			dt.Columns.Add("ContentsId", GetType(Integer))
			dt.Columns.Add("Contents")
			dt.Columns.Add("SlOrder", GetType(Integer))
			Dim j As Integer = 0

			' Each part gets a ContentsId and a 1-based SlOrder taken from j+1; rows with text
			' carry it in Contents, and rows 10, 32 and 11 leave Contents unset.
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 1
			dt.Rows(dt.Rows.Count - 1).Item("Contents") = "Dear Parent, Score sheet of your child"
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			j += 1
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			' No Contents is set, so this row's Contents stays DBNull and is saved as DBNull
			' below.
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 10
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			j += 1
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 3
			dt.Rows(dt.Rows.Count - 1).Item("Contents") = "for"
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			j += 1
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 32
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			j += 1
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 4
			dt.Rows(dt.Rows.Count - 1).Item("Contents") = "as follows : - "
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			j += 1
			' Sixth and last part; j is 5 here and is not incremented, giving SlOrder 6.
			dt.Rows.Add()
			dt.Rows(dt.Rows.Count - 1).Item("formatId") = id
			dt.Rows(dt.Rows.Count - 1).Item("ContentsId") = 11
			dt.Rows(dt.Rows.Count - 1).Item("SlOrder") = j + 1
			' j is reused as the row index, so the SlOrder values already stored (1 to 6) are not
			' affected by resetting it.
			For j = 0 To dt.Rows.Count - 1

				htTabulation = New Hashtable
				htTabulation.Add("FormatId", dt.Rows(j)("formatId"))
				htTabulation.Add("ContentsId", dt.Rows(j)("ContentsId"))
				' Rows without text go to the table as DBNull.Value instead of through strSQL.
				If Not IsDBNull(dt.Rows(j)("Contents")) Then
					htTabulation.Add("Contents", strSQL(dt.Rows(j)("Contents")))
				Else
					htTabulation.Add("Contents", DBNull.Value)
				End If
				htTabulation.Add("SlOrder", dt.Rows(j)("SlOrder"))

				' One insert per part into CustomSMSFormatDet, all sharing the FormatId saved
				' above; the order of the six rows comes from SlOrder.
				saveRecords("CustomSMSFormatDet", htTabulation, "", conReg, Nothing)

			Next
		End If
    End Sub

#End Region

#Region "Version [1.0.63]"

    ''' <summary>
    ''' Registers Co-Scholastic Report Card (50064) under Report Cards (50029). Before that, if
    ''' UserOption has no row for object 50064, it removes the UserOption rows for 50029 and 50011.
    ''' </summary>
    Private Sub version_1_0_63()
		' SELECT 1 yields 1 for any matching row; with none, ExecuteScalar returns Nothing.
		Dim cmdtext As String = "SELECT 1 FROM UserOption Where ObjectId=50064 "
		Dim checkScalar = New OleDb.OleDbCommand(cmdtext, conReg).ExecuteScalar()
		' Nothing does not equal 1, so a missing 50064 row makes the test true and the two deletes
		' run.
		If Not checkScalar = 1 Then
			deleteRecords("UserOption", "ObjectId=50029", conReg, Nothing)
			deleteRecords("UserOption", "ObjectId=50011", conReg, Nothing)
		End If


		' Level 2 under 50029 with order 600, after the existing report cards (300 to 340).
		addAppObjects(50064, "Co-Scholastic Report Card", "MNUCOSCHOLASTICREPORTCARD", 2, "RALLEREL", 600, conReg, 50029)

	End Sub

	''' <summary>
	''' Returns the next free value of fldnm as MAX plus one over the rows chosen by where; where
	''' must begin with a space and its keyword, as " WHERE ...", because it is joined straight
	''' after tableName.
	''' </summary>
	Private Function getNewIdCustomSMS(ByVal fldnm As String, ByVal where As String, ByVal tableName As String, Optional ByVal conVal As Object = Nothing, Optional ByVal tranOb As Object = Nothing) As Long
		Dim newId As Long
		Dim strquery As String
		' MAX over no rows is NULL and NULL + 1 stays NULL, which the DBNull branch below turns
		' into 1.
		strquery = "SELECT MAX(" & fldnm & ") + 1" & _
				   " FROM " & tableName & where
		Dim cmd As OleDb.OleDbCommand
		' Without a connection argument the query runs on conSchool; version_1_0_60 passes conReg.
		If conVal Is Nothing Then
			cmd = New OleDb.OleDbCommand(strquery, conSchool)
		Else
			cmd = New OleDb.OleDbCommand(strquery, CType(conVal, OleDb.OleDbConnection))
		End If
		' A transaction is attached only when one is passed, which OleDb requires when the
		' connection has an open transaction.
		If Not tranOb Is Nothing Then
			cmd.Transaction = CType(tranOb, OleDb.OleDbTransaction)
		End If
		Dim dr As OleDb.OleDbDataReader
		dr = cmd.ExecuteReader
		Dim flg As Boolean
		flg = dr.Read

		' The aggregate query returns one row, so Read succeeds; if it did not, newId would keep
		' its default of 0.
		If flg = True Then
			If ((IsDBNull(dr.GetValue(0)))) Then
				newId = 1
			Else
				' Val reads the numeric value, so a max of 7 returns 8.
				newId = CLng(Val(dr.GetValue(0)))
			End If
		End If
		' The reader is closed before returning so the connection can run later commands.
		dr.Close()
		Return newId
	End Function
	''' <summary>
	''' Reports whether any row of strTableName meets strWhereClause; the default "1=1" asks whether
	''' the table has any rows at all. It always uses conReg whatever the caller's connection, and
	''' inside it the local strSQL hides the quoting helper of the same name.
	''' </summary>
	Private Function isExistingCustomSMS(ByVal strTableName As String, Optional ByVal strWhereClause As String = "1=1", _
							  Optional ByVal sqlTran As OleDb.OleDbTransaction = Nothing) As Boolean
		Dim strSQL As String
		' The where clause is joined as given, so callers quote their own values, as
		' version_1_0_60 does with strSQL.
		strSQL = "SELECT 1 FROM " + strTableName + " Where " + strWhereClause
		Dim ocmd As New OleDb.OleDbCommand(strSQL, conReg)
		If Not IsNothing(sqlTran) Then
			ocmd.Transaction = sqlTran
		End If
		' ExecuteScalar gives 1 for the first matching row or Nothing when none matches, and
		' Nothing = 1 is False.
		If ocmd.ExecuteScalar() = 1 Then
			Return True
		Else
			Return False
		End If

	End Function

#End Region

End Class
