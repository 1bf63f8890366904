Imports System.Data.OleDb

Partial Public Class frmMarkEntryImport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads the criteria configured for the tools of the trial held in courseSubjectTrialId,
    ''' ordered by CriteriaOrder, with each criterion's MaxMark. The result is assigned to the
    ''' shared field dt and also returned. Callers that read dt later see this table only until
    ''' another method here reassigns dt, which both level-check methods do.
    ''' </summary>
    Private Function getCriteriaDetails(ByVal transObj As OleDbTransaction, Optional ByVal TempCouSubTrTool As String = Nothing) As DataTable
        Dim strSql As String = String.Empty
        ' In VB a Nothing string compares equal to "", so leaving out the optional argument and
        ' passing an empty string both take this unfiltered branch.
        If TempCouSubTrTool = "" Then
            strSql = "Select  USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark " &
                        "From USACriteriaMaster INNER Join (USACourseSubjectTrialTool INNER Join USACourseSubjectToolCriteria On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) On USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId " &
                        "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ")) " &
                        "Order By USACourseSubjectToolCriteria.CriteriaOrder "
        Else
            ' TempCouSubTrTool is pasted into IN(...) as is, so it must already be a
            ' comma-separated id list. For example "12,15" becomes IN(12,15) and keeps only the
            ' criteria of tools 12 and 15.
            strSql = "Select  USACourseSubjectTrialTool.CourseSubjectTrialToolId, USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACriteriaMaster.CriteriaName, USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark " &
                        "From USACriteriaMaster INNER Join (USACourseSubjectTrialTool INNER Join USACourseSubjectToolCriteria On USACourseSubjectTrialTool.CourseSubjectTrialToolId = USACourseSubjectToolCriteria.CourseSubjectTrialToolId) On USACriteriaMaster.CriteriaId = USACourseSubjectToolCriteria.CriteriaId " &
                        "Where (((USACourseSubjectTrialTool.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And USACourseSubjectTrialTool.CourseSubjectTrialToolId IN(" + TempCouSubTrTool + ")) " &
                        "Order By USACourseSubjectToolCriteria.CriteriaOrder "
        End If
        ' With no transaction the two-argument getDataTable overload is used; otherwise the query
        ' runs inside the caller's open transaction.
        If transObj Is Nothing Then
            dt = getDataTable(strSql, conSchool)
        Else
            dt = getDataTable(strSql, conSchool, transObj)
        End If
        Return dt
    End Function
    ''' <summary>
    ''' Adds or reuses a NoOfColumns column on the tool table and stores in it how many criteria
    ''' rows share each tool's CourseSubjectTrialToolId. For example, a tool 7 row checked against
    ''' criteria rows for tools 7, 7 and 9 gets 2. The same table instance is changed in place and
    ''' returned.
    ''' </summary>
    Private Function columnsNeeded(ByVal dttool As DataTable, dtcriteria As DataTable, ByVal transObj As OleDbTransaction) As DataTable
        Dim strSql As String = String.Empty
        Dim i, j, noofcol As Integer
        ' The column is added only when missing, so a second call on the same table does not hit
        ' DataColumnCollection's duplicate-name exception. Added without a type, the column holds
        ' strings, so the counts are stored as text.
        If Not dttool.Columns.Contains("NoOfColumns") Then
            dttool.Columns.Add("NoOfColumns")
        End If
        For i = 0 To dttool.Rows.Count - 1
            ' The count restarts for each tool, and a tool with no matching criteria ends with 0.
            noofcol = 0
            dttool.Rows(i).Item("NoOfColumns") = noofcol
            ' Nested scan: every criteria row is compared with every tool row, so the cost grows
            ' with tools times criteria.
            For j = 0 To dtcriteria.Rows.Count - 1
                ' Both items are Object, so this is a late-bound equality test on the two id
                ' values.
                If dttool.Rows(i).Item("CourseSubjectTrialToolId") = dtcriteria.Rows(j).Item("CourseSubjectTrialToolId") Then
                    noofcol = noofcol + 1
                End If
            Next
            dttool.Rows(i).Item("NoOfColumns") = noofcol
        Next
        Return dttool
    End Function
    ''' <summary>
    ''' Reads the sub-subject trial rows that match courseSubid, the assessment, term and trial
    ''' chosen in the combo boxes, part gcnstPart1Id and SubSubjectId. The result is stored in
    ''' dttrlCount so callers can test its row count. The function has no As clause, so it returns
    ''' Object. It always passes tranObj and has no branch for a missing transaction.
    ''' </summary>
    Private Function checkSubSubjectTrial(ByVal tranObj As OleDbTransaction)
        Dim strSql As String = "SELECT USACourseSubSubjectTrial.*
                                    FROM ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) INNER JOIN (USACourseSubjectTrial INNER JOIN USACourseSubSubjectTrial ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId 
                                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"
        dttrlCount = getDataTable(strSql, conSchool, tranObj)
        Return dttrlCount
    End Function
    ''' <summary>
    ''' Handles one sub-subject for which marks are entered at trial level. It first refreshes the
    ''' ids and display names, then checks USAUploadMark. If a "Y" upload exists, it imports the
    ''' file. Otherwise it records "Already Imported" or "Not Uploaded" in dtSubjectStatus.
    ''' </summary>
    Private Sub SubSubjectTrialLevelCheck(ByVal tranObj As OleDbTransaction)
        ' Set to -1 before getCourseSubSubjectTrialId runs; isSubSubjectMarkEntryDn later filters
        ' on this id.
        courseSubSubjectTrialId = -1
        getPartId(tranObj)
        getCourseSubSubjectTrialId(tranObj)
        ' The names are cleared before the get* calls fill them again. subName feeds the status
        ' label below, and getTrialFile builds the file name from these fields.
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing
        subSubjectName = Nothing
        getSubName(tranObj)
        getSubSubjectName(tranObj)
        getTermName(tranObj)
        getAssessmentName(tranObj)
        getDivName(tranObj)
        ' Cleared so that only the file step run for this sub-subject sets the path (getTrialFile,
        ' for example, sets it).
        markImportExcelDir = Nothing
        ' Chr(34) wraps Y in double quotes to form the SQL string literal for UploadStatus.
        Dim strsql As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=" & Chr(34) & "Y" & Chr(34) & ") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"
        dt = getDataTable(strsql, conSchool, tranObj)
        If dt.Rows.Count > 0 Then
            lblUser.Text = " "
            lblUser.Text = userName + " - " + subName + " Importing"
            ' Fills dtTrialMarkDet with any trial-level marks already stored for this sub-subject
            ' and division before the branch below tests it.
            isSubSubjectMarkEntryDn(tranObj)
            ' Both branches make the same two calls, so the import runs whether or not marks
            ' already exist.
            If dtTrialMarkDet.Rows.Count > 0 Then
                getSubSubjectFile()
                SubSubjectImport(tranObj)
            Else
                getSubSubjectFile()
                SubSubjectImport(tranObj)
            End If
        Else
            ' No "Y" upload was found, so the same filter is repeated with status "N" to tell an
            ' earlier import apart from a missing upload.
            strsql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=" & Chr(34) & "N" & Chr(34) & ") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"
            dt = getDataTable(strsql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                AlreadyImported = AlreadyImported + 1
                ' Rows.Add is positional, so the values must follow dtSubjectStatus's column
                ' order; the fourth column is left as DBNull for sub-subjects.
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads the trial-level marks already entered for courseSubSubjectTrialId and divisionId into
    ''' dtTrialMarkDet and returns it. The VB literal """" becomes "" in the SQL, so a null Mark or
    ''' MarkInPer comes back as empty text. The RIGHT JOIN keeps mark rows that have no grade, with
    ''' GradeId and GradeName left null.
    ''' </summary>
    Private Function isSubSubjectMarkEntryDn(ByVal transObj As OleDbTransaction)
        Dim strSql = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId, USASubSubjectTrialEntryBy.SubSubjectTrialEntryById, USASubSubjectTrialEntryBy.StaffId, USASubSubjectTrialEntryBy.EntryDate, USASubSubjectTrialMarkEntryDet.AdmissionNo, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark),"""",USASubSubjectTrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.MarkInPer),"""",USASubSubjectTrialMarkEntryDet.MarkInPer)) AS MarkPercentage, USAGradeMaster.GradeId, USAGradeMaster.GradeName, USASubSubjectTrialMarkEntryDet.Attendance
                            FROM (USASubSubjectTrialMarkEntry INNER JOIN USASubSubjectTrialEntryBy ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialEntryBy.SubSubjectTrialEntryId) INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId
                            WHERE (((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialEntryBy.DivisionId)=" & divisionId & "))"
        If transObj Is Nothing Then
            dtTrialMarkDet = getDataTable(strSql, conSchool)
        Else
            dtTrialMarkDet = getDataTable(strSql, conSchool, transObj)
        End If
        Return dtTrialMarkDet
    End Function
    ''' <summary>
    ''' Runs the same filters as checkSubSubjectTrial but joins through to
    ''' USACourseSubSubjectTrialTool. It returns only the tool ids, one row per linked tool, into
    ''' dttolCount.
    ''' </summary>
    Private Function checkSubSubjectTool(ByVal tranObj As OleDbTransaction)
        Dim strSql As String = "SELECT USACourseSubSubjectTrialTool.CourseSubSubjectTrialToolId
                                    FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN (USACourseSubjectTrial INNER JOIN (USACourseSubSubjectTrial INNER JOIN USACourseSubSubjectTrialTool ON USACourseSubSubjectTrial.CourseSubSubjectTrialId = USACourseSubSubjectTrialTool.CourseSubSubjectTrialId) ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubSubjectTrial.CourseSubjectTrialId) ON USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON USACourseSubject.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId
                                    WHERE (((USACourseSubSubjectTrial.CourseSubjectId)=" & courseSubid & ") AND ((USACourseSubjectAssessment.AssessmentId)=" & cboAssessment.SelectedValue & ") AND ((USACourseSubjectTrial.TermId)=" & cboTerm.SelectedValue & ") AND ((USACourseSubjectTrial.TrialId)=" & cboTrial.SelectedValue & ") AND ((USACoursePart.PartId)=" & gcnstPart1Id & ") AND ((USACourseSubSubjectTrial.SubjectId)=" & SubSubjectId & "))"
        dttolCount = getDataTable(strSql, conSchool, tranObj)
        Return dttolCount
    End Function
    ''' <summary>
    ''' Handles a sub-subject whose marks may be entered per tool. The preparation and status
    ''' handling match SubSubjectTrialLevelCheck. The import choice works in this order: if
    ''' tool-level marks exist, the tool import runs; otherwise, if trial-level marks exist, the
    ''' trial import runs; if neither exists, the tool import is tried first and the trial import
    ''' runs only if tool is still 0.
    ''' </summary>
    Private Sub SubSubjectToolLevelCheck(ByVal tranObj As OleDbTransaction)
        courseSubSubjectTrialId = -1
        getPartId(tranObj)
        getCourseSubSubjectTrialId(tranObj)
        subName = Nothing
        termName = Nothing
        assessmentName = Nothing
        divName = Nothing
        optsubname = Nothing
        subSubjectName = Nothing
        getSubName(tranObj)
        getSubSubjectName(tranObj)
        getTermName(tranObj)
        getAssessmentName(tranObj)
        getDivName(tranObj)
        markImportExcelDir = Nothing
        Dim strsql As String = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=" & Chr(34) & "Y" & Chr(34) & ") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"
        dt = getDataTable(strsql, conSchool, tranObj)
        ' Reset for each sub-subject so that the fallback test below reflects only this pass.
        tool = 0
        If dt.Rows.Count > 0 Then
            lblUser.Text = " "
            lblUser.Text = userName + " - " + subName + " Importing"
            ' Both loaders must run before the branch, because it reads dtToolMarkDet and
            ' dtTrialMarkDet.
            isSubSubjectToolMarkEntryDn(tranObj)
            isSubSubjectMarkEntryDn(tranObj)
            If dtToolMarkDet.Rows.Count > 0 Then
                getSubSubjectToolFile()
                SubSubjectToolImport(tranObj)
            ElseIf dtTrialMarkDet.Rows.Count > 0 Then
                getSubSubjectFile()
                SubSubjectImport(tranObj)
            Else
                getSubSubjectToolFile()
                SubSubjectToolImport(tranObj)
                ' tool was set to 0 above, so the trial import runs here only if the tool import
                ' left it at 0.
                If tool = 0 Then
                    getSubSubjectFile()
                    SubSubjectImport(tranObj)
                End If
            End If
        Else
            strsql = "SELECT USAUploadMark.* FROM USAUploadMark INNER JOIN USACourseSubjectAssessment ON USAUploadMark.CourseSubjectId = USACourseSubjectAssessment.CourseSubjectId
            WHERE (((USACourseSubjectAssessment.AssessmentId)= " & cboAssessment.SelectedValue & ") AND ((USAUploadMark.DivisionId)=" & divisionId & ") AND ((USAUploadMark.CourseSubjectId)=" & courseSubid & ") AND ((USAUploadMark.TermId)=" & cboTerm.SelectedValue & ") AND ((USAUploadMark.TrialId)=" & cboTrial.SelectedValue & ") AND ((USAUploadMark.UploadStatus)=" & Chr(34) & "N" & Chr(34) & ") AND ((USAUploadMark.SubSubjectId)=" & SubSubjectId & "))"
            dt = getDataTable(strsql, conSchool, tranObj)
            If dt.Rows.Count > 0 Then
                AlreadyImported = AlreadyImported + 1
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Already Imported")
            Else
                dtSubjectStatus.Rows.Add(userId, divisionId, courseSubid, DBNull.Value, SubSubjectId, cboTerm.SelectedValue, cboTrial.SelectedValue, "Not Uploaded")
            End If
        End If
    End Sub
    ''' <summary>
    ''' Loads per-tool marks together with their parent trial marks into dtToolMarkDet. It filters
    ''' by the student's DivisionID through the Students join, not by the entering staff's division.
    ''' The inner join to USASubSubjectToolMarkEntryDet drops students who have only trial-level
    ''' marks. USAGradeMaster is joined twice, through a RIGHT JOIN for the trial grade and a LEFT
    ''' JOIN alias for the tool grade, so a missing grade does not drop a row.
    ''' </summary>
    Private Function isSubSubjectToolMarkEntryDn(ByVal transObj As OleDbTransaction)
        Dim strSql = "SELECT USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId, USASubSubjectToolMarkEntryDet.SubSubjectToolEntryDetId, USASubSubjectTrialMarkEntryDet.AdmissionNo, USASubSubjectTrialMarkEntryDet.Attendance, 
                      CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.Mark),"""",USASubSubjectTrialMarkEntryDet.Mark)) AS Mark, CStr(IIf(IsNull(USASubSubjectTrialMarkEntryDet.MarkInPer),"""",USASubSubjectTrialMarkEntryDet.MarkInPer)) AS Percentage, 
                      USASubSubjectTrialMarkEntryDet.GradeId, USAGradeMaster.GradeName, USASubSubjectToolMarkEntryDet.CourseSubSubjectTrialToolId, CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.Mark),"""",USASubSubjectToolMarkEntryDet.Mark)) AS ToolMark, 
                      CStr(IIf(IsNull(USASubSubjectToolMarkEntryDet.MarkInPer),"""",USASubSubjectToolMarkEntryDet.MarkInPer)) AS ToolPercentage, USASubSubjectToolMarkEntryDet.GradeId AS ToolGradeId, USAGradeMaster_1.GradeName AS ToolGradeName
                    FROM (((USASubSubjectTrialMarkEntry INNER JOIN (USAGradeMaster RIGHT JOIN USASubSubjectTrialMarkEntryDet ON USAGradeMaster.GradeId = USASubSubjectTrialMarkEntryDet.GradeId) ON USASubSubjectTrialMarkEntry.SubSubjectTrialEntryId = USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryId) INNER JOIN USASubSubjectToolMarkEntryDet ON USASubSubjectTrialMarkEntryDet.SubSubjectTrialEntryDetId = USASubSubjectToolMarkEntryDet.SubSubjectTrialEntryDetId) INNER JOIN Students ON USASubSubjectTrialMarkEntryDet.AdmissionNo = Students.AdmissionNo) LEFT JOIN USAGradeMaster AS USAGradeMaster_1 ON USASubSubjectToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId
                    WHERE (((Students.DivisionID)=" & divisionId & ")  AND ((USASubSubjectTrialMarkEntry.CourseSubSubjectTrialId)=" & courseSubSubjectTrialId & ") AND ((USASubSubjectTrialMarkEntry.CourseSubjectId)=" & courseSubid & "))"
        If transObj Is Nothing Then
            dtToolMarkDet = getDataTable(strSql, conSchool)
        Else
            dtToolMarkDet = getDataTable(strSql, conSchool, transObj)
        End If
        Return dtToolMarkDet
    End Function
    ''' <summary>
    ''' Makes sure the markImport folder chain exists, one level at a time. It then cleans the name
    ''' parts and builds markImportExcelDir. When offline import is off, it also requests the file
    ''' through toWeb.
    ''' </summary>
    Private Sub getTrialFile()
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA")
        End If
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB")
        End If
        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL")
        End If


        If Not FileIO.FileSystem.DirectoryExists("C:\LORRATRA\TOWEB\RALLEREL\markImport") Then
            FileIO.FileSystem.CreateDirectory("C:\LORRATRA\TOWEB\RALLEREL\markImport")
        End If
        ' "/" is not allowed in a file name and "&" would split the toWeb query string, so "Maths
        ' & Stats/II" becomes "Maths And Stats-II". subName and assessmentName must already be
        ' set, because they are used without a Nothing check.
        subName = subName.Replace("&", "And")
        subName = subName.Replace("/", "-")
        ' For a String, <> Nothing is the same as <> "", so an empty optsubname also skips the
        ' replacement.
        If optsubname <> Nothing Then
            optsubname = optsubname.Replace("&", "And")
            optsubname = optsubname.Replace("/", "-")
        End If
        assessmentName = assessmentName.Replace("&", "And")
        assessmentName = assessmentName.Replace("/", "-")
        ' A positive optSubId puts the optional subject's name in the file name. For example,
        ' "8A", "French", "Term1" and "Unit Test" give 8A_French_Term1_Unit Test_Assessment.xlsx.
        If optSubId > 0 Then
            markImportExcelDir = "C:\LORRATRA\TOWEB\RALLEREL\markImport\" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Assessment.xlsx"

            'Added for offline import
            If chkOfflineImport.Checked = False Then
                ' Dir returns "" when nothing matches. Otherwise the old file is deleted before
                ' toWeb requests a new one, so a stale copy is not read as fresh. In offline mode
                ' an existing file at this path is used as it is.
                If Dir(markImportExcelDir) <> "" Then Kill(markImportExcelDir)
                ' The filename parameter repeats the local name built above, so the requested file
                ' and markImportExcelDir line up.
                toWeb("Mark Entry Import", "&EntryType=1&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & optsubname & "_" & termName & "_" & assessmentName & "_Assessment.xlsx&rand=55", "")
            End If
        Else
            markImportExcelDir = "C:\LORRATRA\TOWEB\RALLEREL\markImport\" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Assessment.xlsx"
            'Added for offline import
            If chkOfflineImport.Checked = False Then
                If Dir(markImportExcelDir) <> "" Then Kill(markImportExcelDir)
                ' Same request as the optional-subject branch, with subName in place of
                ' optsubname.
                toWeb("Mark Entry Import", "&EntryType=1&UserId=" & userId & "&UserName=" & userName & "&Password=" & userPswrd & "&filename=" & divName & "_" & subName & "_" & termName & "_" & assessmentName & "_Assessment.xlsx&rand=55", "")
            End If
        End If

    End Sub
End Class
