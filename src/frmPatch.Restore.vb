' Copies school setup rows from a set of *_Temp staging tables back into the live USA tables, and
' upgrades each academic year's school database to the 1.0.5 layout. Restore reads every staging
' table into memory first and only then writes rows through saveRecords, all inside the caller's
' transaction. The add* helpers are single-row INSERT alternatives that share the class-level cmd
' object. version_1_0_5 opens each year's database in turn through the shared concurrentyear
' connection and runs the schema steps, each of which checks before it creates. strQry, ht, dt,
' cmd and concurrentyear are class-level fields, so each step overwrites whatever the previous
' step left in them.
Imports System.Data.OleDb
Imports eSSOnline

Partial Public Class frmPatch
    Inherits Form

#Region "Restore Transaction"

    ''' <summary>
    ''' tranObj must be a live transaction on conSchool. Every read and every write goes through it,
    ''' so the reads also see rows that earlier work in the same transaction has not yet committed.
    ''' </summary>
    Private Sub Restore(ByVal tranObj As OleDbTransaction)
        Dim dtUSATrialMaster_Temp As New DataTable
        Dim dtUSACoursePart_Temp As New DataTable
        Dim dtUSACourseSubject_Temp As New DataTable
        Dim dtUSACourseSubjectAssessment_Temp As New DataTable
        Dim dtUSACourseSubjectTrial_Temp As New DataTable
        Dim dtUSAStudentOptions_Temp As New DataTable
        Dim dtUSACourseSubjectTrialTool_Temp As New DataTable
        Dim dtUSACourseSubjectToolCriteria_Temp As New DataTable
        Dim dtUSACoursePeriodicAssessment_Temp As New DataTable
        Dim dtUSACoursePeriodicAssessmentDet_Temp As New DataTable
        Dim dtUSACourseFinalSetting_Temp As New DataTable
        Dim dtUSACourseFinalSettingDet_Temp As New DataTable
        Dim dtUSATrialMaster As New DataTable
        ' Despite its name, this variable holds each trial's TrialId, which is then spliced into
        ' the lookup query below.
        Dim AssessmentId As Integer = 0

        ' USATrialMaster_Temp supplies only TrialId and TrialName; the AssessmentId that the live
        ' table needs is rebuilt in the loop that follows.
        strQry = "SELECT USATrialMaster_Temp.TrialId,USATrialMaster_Temp.TrialName " & _
                 "FROM USATrialMaster_Temp"
        dtUSATrialMaster = getDataTable(strQry, conSchool, tranObj)
        ' The column is added without a type, so ADO.NET makes it a String column. Rows with no
        ' match keep DBNull.
        dtUSATrialMaster.Columns.Add("AssessmentId")

        ' For each trial, an assessment is looked up by joining USACourseSubjectTrial_Temp to
        ' USACourseSubjectAssessment_Temp on CourseSubjectAssessmentId. For example, TrialId 5
        ' used by a trial row whose assessment row has AssessmentId 2 gets "2" stored here.
        For y As Integer = 0 To dtUSATrialMaster.Rows.Count - 1

            AssessmentId = 0
            ' CInt throws if TrialId is DBNull or cannot be converted to an integer.
            AssessmentId = CInt(dtUSATrialMaster.Rows(y).Item("TrialId"))

            'chk the assessmentid is able to get
            strQry = "SELECT TOP 1 USACourseSubjectTrial_Temp.TrialId, USACourseSubjectAssessment_Temp.AssessmentId" & vbCrLf & _
                    "FROM USACourseSubjectAssessment_Temp INNER JOIN USACourseSubjectTrial_Temp ON USACourseSubjectAssessment_Temp.CourseSubjectAssessmentId = USACourseSubjectTrial_Temp.CourseSubjectAssessmentId" & vbCrLf & _
                    "WHERE (((USACourseSubjectTrial_Temp.TrialId)=" & AssessmentId & "))"
            ' TOP 1 with no ORDER BY means that when a trial is linked to several assessments, the
            ' database chooses which AssessmentId is returned.
            dtUSATrialMaster_Temp = getDataTable(strQry, conSchool, tranObj)
            ' When a trial has no linked assessment rows, nothing is set and the trial is saved
            ' with a null AssessmentId.
            If dtUSATrialMaster_Temp.Rows.Count > 0 Then
                dtUSATrialMaster.Rows(y).Item("AssessmentId") = dtUSATrialMaster_Temp.Rows(0).Item("AssessmentId")
            End If

        Next

        ' All remaining staging tables are loaded in full before any insert runs, so the writes
        ' below cannot affect what was read.
        strQry = "SELECT  USACoursePart_Temp.* FROM  USACoursePart_Temp"
        dtUSACoursePart_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseSubject_Temp.* FROM USACourseSubject_Temp"
        dtUSACourseSubject_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseSubjectAssessment_Temp.* FROM USACourseSubjectAssessment_Temp"
        dtUSACourseSubjectAssessment_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseSubjectTrial_Temp.* FROM USACourseSubjectTrial_Temp"
        dtUSACourseSubjectTrial_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USAStudentOptions_Temp.* FROM USAStudentOptions_Temp"
        dtUSAStudentOptions_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseSubjectTrialTool_Temp.* FROM USACourseSubjectTrialTool_Temp"
        dtUSACourseSubjectTrialTool_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseSubjectToolCriteria_Temp.* FROM USACourseSubjectToolCriteria_Temp"
        dtUSACourseSubjectToolCriteria_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACoursePeriodicAssessment_Temp.* FROM USACoursePeriodicAssessment_Temp"
        dtUSACoursePeriodicAssessment_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACoursePeriodicAssessmentDet_Temp.* FROM USACoursePeriodicAssessmentDet_Temp"
        dtUSACoursePeriodicAssessmentDet_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseFinalSetting_Temp.* FROM USACourseFinalSetting_Temp"
        dtUSACourseFinalSetting_Temp = getDataTable(strQry, conSchool, tranObj)

        strQry = "SELECT USACourseFinalSettingDet_Temp.* FROM USACourseFinalSettingDet_Temp"
        dtUSACourseFinalSettingDet_Temp = getDataTable(strQry, conSchool, tranObj)

        'restore USATrialMaster table
        ht = New Hashtable
        ' Tables are written in a fixed order. Among the tables created in this file,
        ' USACoursePeriodicAssessment comes before its Det rows, and USATrialMaster comes before
        ' the Det rows that reference it, so referenced keys exist first.
        For i As Integer = 0 To dtUSATrialMaster.Rows.Count - 1
            ht.Clear()
            ' A single Hashtable is cleared and refilled for each row. Its keys are the
            ' destination column names, and Add throws if a key is repeated within one row.
            ht.Add("TrialId", dtUSATrialMaster.Rows(i).Item("TrialId"))
            ' Text columns are passed through strSQL before saving, while numeric and key columns
            ' are passed as the raw DataRow values.
            ht.Add("TrialName", strSQL(dtUSATrialMaster.Rows(i).Item("TrialName")))
            ht.Add("AssessmentId", dtUSATrialMaster.Rows(i).Item("AssessmentId"))
            saveRecords("USATrialMaster", ht, "", conSchool, tranObj)
        Next

        'restore USACoursePart table
        ht = New Hashtable
        ' Key values such as CoursePartId are copied unchanged, so the live table ends up with the
        ' same ids as staging and the child tables restored later still match them.
        For i As Integer = 0 To dtUSACoursePart_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CoursePartId", dtUSACoursePart_Temp.Rows(i).Item("CoursePartId"))
            ht.Add("CourseId", dtUSACoursePart_Temp.Rows(i).Item("CourseId"))
            ht.Add("PartId", dtUSACoursePart_Temp.Rows(i).Item("PartId"))
            ht.Add("GradeTypeId", dtUSACoursePart_Temp.Rows(i).Item("GradeTypeId"))
            ht.Add("EntryMethod", strSQL(dtUSACoursePart_Temp.Rows(i).Item("EntryMethod")))
            saveRecords("USACoursePart", ht, "", conSchool, tranObj)
        Next

        'restore USACourseSubject table
        ht = New Hashtable
        For i As Integer = 0 To dtUSACourseSubject_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CourseSubjectId", dtUSACourseSubject_Temp.Rows(i).Item("CourseSubjectId"))
            ht.Add("CoursePartId", dtUSACourseSubject_Temp.Rows(i).Item("CoursePartId"))
            ht.Add("SubjectId", dtUSACourseSubject_Temp.Rows(i).Item("SubjectId"))
            ht.Add("SlOrder", dtUSACourseSubject_Temp.Rows(i).Item("SlOrder"))
            ht.Add("ReportCardSubject", strSQL(dtUSACourseSubject_Temp.Rows(i).Item("ReportCardSubject")))
            saveRecords("USACourseSubject", ht, "", conSchool, tranObj)
        Next

        'restore USACourseSubjectAssessment table
        ht = New Hashtable
        ' USACourseSubjectAssessment is restored after USACourseSubject, whose CourseSubjectId
        ' values its rows carry.
        For i As Integer = 0 To dtUSACourseSubjectAssessment_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CourseSubjectAssessmentId", dtUSACourseSubjectAssessment_Temp.Rows(i).Item("CourseSubjectAssessmentId"))
            ht.Add("CourseSubjectId", dtUSACourseSubjectAssessment_Temp.Rows(i).Item("CourseSubjectId"))
            ht.Add("AssessmentId", dtUSACourseSubjectAssessment_Temp.Rows(i).Item("AssessmentId"))
            ht.Add("Weightage", dtUSACourseSubjectAssessment_Temp.Rows(i).Item("Weightage"))
            ht.Add("AssessmentOrder", dtUSACourseSubjectAssessment_Temp.Rows(i).Item("AssessmentOrder"))
            ht.Add("ConsiderPromotion", strSQL(dtUSACourseSubjectAssessment_Temp.Rows(i).Item("ConsiderPromotion")))
            saveRecords("USACourseSubjectAssessment", ht, "", conSchool, tranObj)
        Next

        'restore USACourseSubjectTrial table
        ht = New Hashtable
        ' Trial rows carry CourseSubjectAssessmentId and TrialId, both of which were written
        ' earlier in this method.
        For i As Integer = 0 To dtUSACourseSubjectTrial_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CourseSubjectTrialId", dtUSACourseSubjectTrial_Temp.Rows(i).Item("CourseSubjectTrialId"))
            ht.Add("CourseSubjectAssessmentId", dtUSACourseSubjectTrial_Temp.Rows(i).Item("CourseSubjectAssessmentId"))
            ht.Add("TermId", dtUSACourseSubjectTrial_Temp.Rows(i).Item("TermId"))
            ht.Add("TrialId", dtUSACourseSubjectTrial_Temp.Rows(i).Item("TrialId"))
            ht.Add("TrialOrder", dtUSACourseSubjectTrial_Temp.Rows(i).Item("TrialOrder"))
            ht.Add("MaxMark", dtUSACourseSubjectTrial_Temp.Rows(i).Item("MaxMark"))
            saveRecords("USACourseSubjectTrial", ht, "", conSchool, tranObj)
        Next

        'restore USAStudentOptions table
        ht = New Hashtable
        ' Student options refer to CourseSubjectId and SubjectId, so they are written after course
        ' subjects.
        For i As Integer = 0 To dtUSAStudentOptions_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("OptionId", dtUSAStudentOptions_Temp.Rows(i).Item("OptionId"))
            ht.Add("AdmissionNo", dtUSAStudentOptions_Temp.Rows(i).Item("AdmissionNo"))
            ht.Add("CourseSubjectId ", dtUSAStudentOptions_Temp.Rows(i).Item("CourseSubjectId"))
            ht.Add("SubjectId", dtUSAStudentOptions_Temp.Rows(i).Item("SubjectId"))
            saveRecords("USAStudentOptions", ht, "", conSchool, tranObj)
        Next

        'restore USACourseSubjectTrialTool table
        ht = New Hashtable
        For i As Integer = 0 To dtUSACourseSubjectTrialTool_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CourseSubjectTrialToolId", dtUSACourseSubjectTrialTool_Temp.Rows(i).Item("CourseSubjectTrialToolId"))
            ht.Add("CourseSubjectTrialId", dtUSACourseSubjectTrialTool_Temp.Rows(i).Item("CourseSubjectTrialId"))
            ht.Add("ToolId", dtUSACourseSubjectTrialTool_Temp.Rows(i).Item("ToolId"))
            ht.Add("MaxMark", dtUSACourseSubjectTrialTool_Temp.Rows(i).Item("MaxMark"))
            ht.Add("ToolOrder", dtUSACourseSubjectTrialTool_Temp.Rows(i).Item("ToolOrder"))
            saveRecords("USACourseSubjectTrialTool", ht, "", conSchool, tranObj)
        Next

        'restore USACourseSubjectToolCriteria table
        ht = New Hashtable
        For i As Integer = 0 To dtUSACourseSubjectToolCriteria_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CourseSubjectToolCriteriaId", dtUSACourseSubjectToolCriteria_Temp.Rows(i).Item("CourseSubjectToolCriteriaId"))
            ht.Add("CourseSubjectTrialToolId", dtUSACourseSubjectToolCriteria_Temp.Rows(i).Item("CourseSubjectTrialToolId"))
            ht.Add("CriteriaId", dtUSACourseSubjectToolCriteria_Temp.Rows(i).Item("CriteriaId"))
            ht.Add("MaxMark", dtUSACourseSubjectToolCriteria_Temp.Rows(i).Item("MaxMark"))
            ht.Add("CriteriaOrder", dtUSACourseSubjectToolCriteria_Temp.Rows(i).Item("CriteriaOrder"))
            saveRecords("USACourseSubjectToolCriteria", ht, "", conSchool, tranObj)
        Next

        'restore USACoursePeriodicAssessment table
        ht = New Hashtable
        ' Periodic assessment rows are written before their detail rows in the next loop, because
        ' USACoursePeriodicAssessmentDet has a relation to CoursePeriodicId.
        For i As Integer = 0 To dtUSACoursePeriodicAssessment_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CoursePeriodicId", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("CoursePeriodicId"))
            ht.Add("CourseId", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("CourseId"))
            ht.Add("TermId", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("TermId"))
            ht.Add("PeriodicAssessmentId", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("PeriodicAssessmentId"))
            ht.Add("PeriodicOrder", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("PeriodicOrder"))
            ht.Add("AssessmentId", dtUSACoursePeriodicAssessment_Temp.Rows(i).Item("AssessmentId"))
            saveRecords("USACoursePeriodicAssessment", ht, "", conSchool, tranObj)
        Next

        'restore USACoursePeriodicAssessmentDet table
        ht = New Hashtable
        ' ConvertFunction is a text(1) column in the table definition, so it goes through strSQL,
        ' while ConvertScore is a short and is passed raw.
        For i As Integer = 0 To dtUSACoursePeriodicAssessmentDet_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("CoursePeriodicDetId", dtUSACoursePeriodicAssessmentDet_Temp.Rows(i).Item("CoursePeriodicDetId"))
            ht.Add("CoursePeriodicId", dtUSACoursePeriodicAssessmentDet_Temp.Rows(i).Item("CoursePeriodicId"))
            ht.Add("TrialId", dtUSACoursePeriodicAssessmentDet_Temp.Rows(i).Item("TrialId"))
            ht.Add("ConvertScore", dtUSACoursePeriodicAssessmentDet_Temp.Rows(i).Item("ConvertScore"))
            ht.Add("ConvertFunction", strSQL(dtUSACoursePeriodicAssessmentDet_Temp.Rows(i).Item("ConvertFunction")))
            saveRecords("USACoursePeriodicAssessmentDet", ht, "", conSchool, tranObj)
        Next

        'restore dtUSACourseFinalSetting table
        ht = New Hashtable
        ' Final settings refer to CourseSubjectAssessmentId rows restored above, and their
        ' FinalSettingId values are referenced by the detail loop that follows.
        For i As Integer = 0 To dtUSACourseFinalSetting_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("FinalSettingId", dtUSACourseFinalSetting_Temp.Rows(i).Item("FinalSettingId"))
            ht.Add("CourseSubjectAssessmentId", dtUSACourseFinalSetting_Temp.Rows(i).Item("CourseSubjectAssessmentId"))
            ht.Add("TermId", dtUSACourseFinalSetting_Temp.Rows(i).Item("TermId"))
            ' A null AvgBestSum is passed on as the DBNull value itself. Only a non-null
            ' AvgBestSum goes through strSQL.
            If IsDBNull(dtUSACourseFinalSetting_Temp.Rows(i).Item("AvgBestSum")) Then
                ht.Add("AvgBestSum", dtUSACourseFinalSetting_Temp.Rows(i).Item("AvgBestSum"))
            Else
                ht.Add("AvgBestSum", strSQL(dtUSACourseFinalSetting_Temp.Rows(i).Item("AvgBestSum")))
            End If
            ht.Add("AvgBestCount", dtUSACourseFinalSetting_Temp.Rows(i).Item("AvgBestCount"))
            ht.Add("SumBestCount", dtUSACourseFinalSetting_Temp.Rows(i).Item("SumBestCount"))
            saveRecords("USACourseFinalSetting", ht, "", conSchool, tranObj)
        Next

        'restore dtUSACourseFinalSettingDet table
        ht = New Hashtable
        ' Detail rows are written last because they reference FinalSettingId from the previous
        ' loop and TrialId from USATrialMaster.
        For i As Integer = 0 To dtUSACourseFinalSettingDet_Temp.Rows.Count - 1
            ht.Clear()
            ht.Add("FinalSettingDetId", dtUSACourseFinalSettingDet_Temp.Rows(i).Item("FinalSettingDetId"))
            ht.Add("FinalSettingId", dtUSACourseFinalSettingDet_Temp.Rows(i).Item("FinalSettingId"))
            ht.Add("TrialId", dtUSACourseFinalSettingDet_Temp.Rows(i).Item("TrialId"))
            saveRecords("USACourseFinalSettingDet", ht, "", conSchool, tranObj)
        Next

    End Sub

    ''' <summary>
    ''' Inserts one USACoursePart row through the shared cmd, with the values joined by strCSV in
    ''' the same order as the column list.
    ''' </summary>
    Private Sub addUSACoursePart(ByVal con As OleDbConnection, ByVal CoursePartId As Long, ByVal CourseID As Long, ByVal PartId As Long, ByVal GradeTypeId As Long, ByVal EntryMethod As String, ByVal tranObj As OleDbTransaction)
        Dim strInsert As String
        ' On Error Resume Next makes every statement below continue after an error, so the caller
        ' sees no exception from this insert.
        On Error Resume Next
        ' Only EntryMethod is passed through strSQL. The four ids are converted to text by strCSV.
        strInsert = "INSERT INTO USACoursePart(CoursePartId,CourseId,PartId,GradeTypeId,EntryMethod) VALUES (" & strCSV(CoursePartId, CourseID, PartId, GradeTypeId, strSQL(EntryMethod)) & ")"

        ' cmd is a class-level command, so its text, connection and transaction are reset on every
        ' call before it executes.
        cmd.CommandText = strInsert
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Uses the same pattern as addUSACoursePart. Here ReportCardSubject is the only value passed
    ''' through strSQL.
    ''' </summary>
    Private Sub addUSACourseSubject(ByVal con As OleDbConnection, ByVal CourseSubjectId As Long, ByVal CoursePartId As Long, ByVal SubjectId As Long, ByVal SlOrder As Long, ByVal ReportCardSubject As String, ByVal tranObj As OleDbTransaction)
        Dim strInsert As String
        On Error Resume Next
        strInsert = "INSERT INTO USACourseSubject(CourseSubjectId,CoursePartId,SubjectId,SlOrder,ReportCardSubject) VALUES (" & strCSV(CourseSubjectId, CoursePartId, SubjectId, SlOrder, strSQL(ReportCardSubject)) & ")"

        cmd.CommandText = strInsert
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Uses the same pattern with six columns. ConsiderPromotion is the only string value.
    ''' </summary>
    Private Sub addUSACourseSubjectAssessment(ByVal con As OleDbConnection, ByVal CourseSubjectAssessmentId As Long, ByVal CourseSubjectId As Long, ByVal AssessmentId As Long, ByVal Weightage As Long, ByVal AssessmentOrder As Long, ByVal ConsiderPromotion As String, ByVal tranObj As OleDbTransaction)
        Dim strInsert As String
        On Error Resume Next
        strInsert = "INSERT INTO USACourseSubjectAssessment(CourseSubjectAssessmentId,CourseSubjectId,AssessmentId,Weightage,AssessmentOrder,ConsiderPromotion) VALUES (" & strCSV(CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, Weightage, AssessmentOrder, strSQL(ConsiderPromotion)) & ")"

        cmd.CommandText = strInsert
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' Unlike the three helpers above, this one has no On Error Resume Next, so a failed INSERT
    ''' raises to the caller. It also overwrites the shared strQry.
    ''' </summary>
    Private Sub addUSATrialMaster(ByVal TrialId As Long, ByVal TrialName As String, ByVal AssessmentId As Long, ByVal con As OleDbConnection, ByVal tranObj As OleDbTransaction)
        strQry = "INSERT INTO USATrialMaster(TrialId,TrialName,AssessmentId) VALUES(" & strCSV(TrialId, strSQL(TrialName), AssessmentId) & ")"

        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()
    End Sub

    ''' <summary>
    ''' All six values are Long, so none of them goes through strSQL. Errors propagate to the
    ''' caller, as in addUSATrialMaster.
    ''' </summary>
    Private Sub addUSACourseSubjectTrial(ByVal CourseSubjectTrialId As Long, ByVal CourseSubjectAssessmentId As Long, ByVal TermId As Long, ByVal TrialId As Long, ByVal TrialOrder As Long, ByVal MaxMark As Long, ByVal con As OleDbConnection, ByVal tranObj As OleDbTransaction)
        strQry = "INSERT INTO USACourseSubjectTrial(CourseSubjectTrialId,CourseSubjectAssessmentId,TermId,TrialId,TrialOrder,MaxMark) VALUES(" & strCSV(CourseSubjectTrialId, CourseSubjectAssessmentId, TermId, TrialId, TrialOrder, MaxMark) & ")"

        cmd.CommandText = strQry
        cmd.Connection = con
        cmd.Transaction = tranObj
        cmd.ExecuteNonQuery()
    End Sub


#End Region


#Region "Version 1.0.5"

    ''' <summary>
    ''' Applies the 1.0.5 schema changes to every academic year's school database listed in the
    ''' registration database.
    ''' </summary>
    Private Sub version_1_0_5()
        ' Years are read newest first from conReg, and dt is replaced by the query result.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        ' The SHOW_DATE_REPORTCARD parameter is registered once in the registration database,
        ' before the per-year loop.
        parameterNewEntry("SHOW_DATE_REPORTCARD", "False", "Date show or not in Report Card", "U", "USA", conReg)

        ' Each pass reuses the single concurrentyear connection. Any connection left open by the
        ' previous year is closed first, so that the ConnectionString can be changed.
        For ctr As Integer = 0 To dt.Rows.Count - 1
            'open database
            If Not concurrentyear Is Nothing Then If concurrentyear.State = ConnectionState.Open Then concurrentyear.Close()
            ' The file name is built as gDataPath & "SCHOOL" & getConShort(Description) & ".mdb".
            ' The Jet password comes from Decrypt.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "SCHOOL" & getConShort(CStr(dt.Rows(ctr).Item("Description"))) & ".mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            ' The tables are created in this order because later steps set relations to tables
            ' made by earlier ones. USATrialRemarksEntry and USACoursePeriodicAssessment relate to
            ' USAPeriodicAssessment, and the Det table relates to USACoursePeriodicAssessment.
            concurrentyear.Open()

            'create new tables in all databases

            tableUSAPeriodicAssessment(concurrentyear)
            ' This step runs after tableUSAPeriodicAssessment because it adds a relation to that
            ' table.
            modifyUSATrialRemarksEntry(concurrentyear)
            ' This step must come before tableUSACoursePeriodicAssessmentDet, whose relation
            ' points at CoursePeriodicId here.
            tableUSACoursePeriodicAssessment(concurrentyear)
            tableUSACoursePeriodicAssessmentDet(concurrentyear)
            tableUSAPeriodicAssessmentFinal(concurrentyear)
            tableUSAPeriodicAssessmentFinalMark(concurrentyear)
            tableUSAPeriodicAssessmentFinalMarkDet(concurrentyear)

        Next
    End Sub

    ''' <summary>
    ''' Adds CategoryId, PeriodicAssessmentId and TermId to USATrialRemarksEntry, and rebuilds
    ''' TrialId as a nullable column. A relation is set only when createNewField reports that it
    ''' added the field.
    ''' </summary>
    Private Sub modifyUSATrialRemarksEntry(ByVal con As OleDbConnection)
        ' CategoryId is added as not null and then related to USARemarksCategory. After
        ' setRelation, any pending Err description is passed to setErrorOut.
        If createNewField(con, "USATrialRemarksEntry", "CategoryId", "long not null", -1) Then
            setRelation("USATrialRemarksEntry", "USARemarksCategory", "CategoryId", "CategoryId", con, "")
            If Err.Number <> 0 Then setErrorOut(Err.Description)
        End If

        ' PeriodicAssessmentId is nullable, so existing remarks rows need no value for it.
        If createNewField(con, "USATrialRemarksEntry", "PeriodicAssessmentId", "long null", -1) Then
            setRelation("USATrialRemarksEntry", "USAPeriodicAssessment", "PeriodicAssessmentId", "PeriodicAssessmentId", con, "")
        End If
        If Err.Number <> 0 Then setErrorOut(Err.Description)

        ' The TrialId rebuild runs only in the pass that first adds TermId, so running this step
        ' again does not drop TrialId a second time.
        If createNewField(con, "USATrialRemarksEntry", "TermId", "long null", -1) Then
            setRelation("USATrialRemarksEntry", "USATermMaster", "TermId", "TermId", con, "")
            If Err.Number <> 0 Then setErrorOut(Err.Description)

            ' The relation on TrialId is deleted before the field, because Jet will not drop a
            ' column that takes part in a relationship.
            DeleteRelation("USATrialRemarksEntry", con, "FKUSATrialMasterUSATrialRemarksEntryTrialId")
            ' The column is then re-created as long null with its relation to USATrialMaster
            ' restored. Values held in the old TrialId column are not carried over.
            deleteField(con, "USATrialRemarksEntry", "TrialId")
            If createNewField(con, "USATrialRemarksEntry", "TrialId", "long null", -1) Then
                setRelation("USATrialRemarksEntry", "USATrialMaster", "TrialId", "TrialId", con, "")
            End If
        End If

    End Sub

    ''' <summary>
    ''' Creates the USAPeriodicAssessment lookup table when it is absent, and seeds it only in the
    ''' same pass that creates it.
    ''' </summary>
    Private Sub tableUSAPeriodicAssessment(ByVal con As OleDbConnection)
        If Not isTableExists("USAPeriodicAssessment", con) Then
            strQry = " CREATE TABLE USAPeriodicAssessment " & _
                    "( " & _
                    " PeriodicAssessmentId long not null PRIMARY KEY , " & _
                    " PeriodicAssessment text(50) not null , " & _
                    " PromotionBased char(1) not null " & _
                    ") "
            ' Seeding happens only when createNewTable succeeds, so an existing table is never
            ' given duplicate rows with keys 101 to 103.
            If createNewTable(strQry, con) Then
                ht = New Hashtable
                ht.Add("PeriodicAssessmentId", 101)
                ht.Add("PeriodicAssessment", strSQL("Periodic Assessment 1"))
                ht.Add("PromotionBased", strSQL("Y"))
                ' The rows are written through concurrentyear rather than con. In version_1_0_5,
                ' which is the caller here, these are the same connection.
                saveRecords("USAPeriodicAssessment", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("PeriodicAssessmentId", 102)
                ht.Add("PeriodicAssessment", strSQL("Periodic Assessment 2"))
                ht.Add("PromotionBased", strSQL("Y"))
                saveRecords("USAPeriodicAssessment", ht, "", concurrentyear, Nothing)

                ht = New Hashtable
                ht.Add("PeriodicAssessmentId", 103)
                ht.Add("PeriodicAssessment", strSQL("Periodic Assessment 3"))
                ht.Add("PromotionBased", strSQL("Y"))
                saveRecords("USAPeriodicAssessment", ht, "", concurrentyear, Nothing)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the course-level periodic assessment table. TermId is its only nullable column.
    ''' </summary>
    Private Sub tableUSACoursePeriodicAssessment(ByVal con As OleDbConnection)
        If Not isTableExists("USACoursePeriodicAssessment", con) Then
            strQry = " CREATE TABLE USACoursePeriodicAssessment " & _
                    "( " & _
                    " CoursePeriodicId long not null PRIMARY KEY , " & _
                    " CourseId long not null , " & _
                    " TermId long null , PeriodicAssessmentId long not null , PeriodicOrder short not null , AssessmentId long not null) "
            ' All four relations are set only after the table is created. Two are given explicit
            ' constraint names, and the other two are passed "".
            If createNewTable(strQry, con) Then
                setRelation("USACoursePeriodicAssessment", "Courses", "CourseId", "CourseId", con, "")
                setRelation("USACoursePeriodicAssessment", "USATermMaster", "TermId", "TermId", con, "")
                setRelation("USACoursePeriodicAssessment", "USAPeriodicAssessment", "PeriodicAssessmentId", "PeriodicAssessmentId", con, "FKUSACourPAUSAPeriodicAssessmentId")
                setRelation("USACoursePeriodicAssessment", "USAAssessmentMaster", "AssessmentId", "AssessmentId", con, "FKUSACourPAssUSAAssesmentAssessmentId")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the detail table that maps each course periodic assessment to trials with a score
    ''' conversion. ConvertScore is a short and ConvertFunction holds a single character.
    ''' </summary>
    Private Sub tableUSACoursePeriodicAssessmentDet(ByVal con As OleDbConnection)
        If Not isTableExists("USACoursePeriodicAssessmentDet", con) Then
            strQry = " CREATE TABLE USACoursePeriodicAssessmentDet " & _
                    "( " & _
                    " CoursePeriodicDetId long not null PRIMARY KEY , " & _
                    " CoursePeriodicId long not null , " & _
                    " TrialId long not null , " & _
                    "ConvertScore short not null , " & _
                    "ConvertFunction text(1) not null " & _
                    ") "
            ' The relations point to USACoursePeriodicAssessment and USATrialMaster, so both must
            ' already exist in this database.
            If createNewTable(strQry, con) Then
                setRelation("USACoursePeriodicAssessmentDet", "USACoursePeriodicAssessment", "CoursePeriodicId", "CoursePeriodicId", con, "FKUSACSPADetUSACSPACourPId")
                setRelation("USACoursePeriodicAssessmentDet", "USATrialMaster", "TrialId", "TrialId", con, "")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the per-subject final periodic assessment table. It is keyed by PAFinalId, and
    ''' TermId is optional.
    ''' </summary>
    Private Sub tableUSAPeriodicAssessmentFinal(ByVal con As OleDbConnection)
        If Not isTableExists("USAPeriodicAssessmentFinal", con) Then
            strQry = " CREATE TABLE USAPeriodicAssessmentFinal " & _
                    "( " & _
                    " PAFinalId long not null PRIMARY KEY , " & _
                    " CourseSubjectId long not null , TermId long null , PeriodicAssessmentId long not null" & _
                    ")"
            ' The relations point to USACourseSubject, USATermMaster and USAPeriodicAssessment.
            ' Only the last is given an explicit constraint name.
            If createNewTable(strQry, con) Then
                setRelation("USAPeriodicAssessmentFinal", "USACourseSubject", "CourseSubjectId", "CourseSubjectId", con, "")
                setRelation("USAPeriodicAssessmentFinal", "USATermMaster", "TermId", "TermId", con, "")
                setRelation("USAPeriodicAssessmentFinal", "USAPeriodicAssessment", "PeriodicAssessmentId", "PeriodicAssessmentId", con, "FKUSAPAFinalUSAPAssPAssId")
            End If
        End If
    End Sub



#End Region


End Class
