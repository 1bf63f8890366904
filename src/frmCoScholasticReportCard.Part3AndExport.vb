' Builds the Part 3 (co-scholastic) data and runs the export, upload or print of the term report
' card. ExportOrPrint is the entry point. It sets the logo and signature paths and looks up the
' class teacher, then runs isValidExport, which needs those paths already set. After that it calls
' the fetch routines, each of which fills a form-level DataTable by running a query through
' getDataTable. Every query is limited by the selected division, the admission numbers in
' strSelCont and the comma-separated term ids in cbocoScholasticTerm.Tag. The remaining helpers
' format Excel cells and turn comma-separated grade points into grade names through
' dtGradeDetails_Co_Scholastic.
Imports System.IO
Imports Microsoft.Office.Interop.Excel

Partial Public Class frmCoScholasticReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Loads one row per student, subject and trial for Part 3 into dtPart3TrialMarks. strSelCont
    ''' and cbocoScholasticTerm.Tag are pasted directly into the IN lists, so each must already be a
    ''' comma-separated list of ids. The grade table is LEFT JOINed, so a mark entry with no grade
    ''' still returns a row, with OverAllGrade null.
    ''' </summary>
    Private Sub getPart3TrialMarks()
        strQry = "Select DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USATrialMarkEntryDet.AdmissionNo, 
                  USATrialMarkEntryDet.Attendance, USATrialMarkEntryDet.Mark, USATrialMarkEntryDet.MarkInPer, USATrialMarkEntryDet.GradeId, 
                  USATrialEntryBy.DivisionId, USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USATrialMarkEntry.CourseSubjectId, 
                  USATrialMaster.TrialName, USATermMaster.TermName, USACourseSubjectTrial.MaxMark, USACourseSubject.SlOrder, 
                  USAGradeMaster.GradeName AS OverAllGrade, USATrialMarkEntryDet.AdmissionNo
                  FROM USATrialMaster INNER JOIN ((USATermMaster INNER JOIN (USASubjectMaster 
                  INNER JOIN (USACoursePart INNER JOIN ((USATrialMarkEntry 
                  INNER JOIN USACourseSubjectTrial ON USATrialMarkEntry.CourseSubjectTrialId = USACourseSubjectTrial.CourseSubjectTrialId) 
                  INNER JOIN USACourseSubject ON USATrialMarkEntry.CourseSubjectId = USACourseSubject.CourseSubjectId) 
                  ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId) 
                  ON USATermMaster.TermId = USACourseSubjectTrial.TermId) INNER JOIN ((USATrialMarkEntryDet 
                  INNER JOIN USATrialEntryBy ON USATrialMarkEntryDet.TrialEntryId = USATrialEntryBy.TrialEntryId) 
                  LEFT JOIN USAGradeMaster ON USATrialMarkEntryDet.GradeId = USAGradeMaster.GradeId) ON USATrialMarkEntry.TrialEntryId = 
                  USATrialMarkEntryDet.TrialEntryId) ON USATrialMaster.TrialId = USACourseSubjectTrial.TrialId
                  WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") AND ((USATrialEntryBy.DivisionId)=" & cboDivision.SelectedValue & ") AND ((USATrialMarkEntryDet.AdmissionNo)in(" & strSelCont & ")) 
                  AND ((USACourseSubjectTrial.TermId) IN(" & cbocoScholasticTerm.Tag & ")));"
        ' Each call replaces dtPart3TrialMarks with a new table instead of appending to it.
        dtPart3TrialMarks = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads the Part 3 tools configured for the selected course, for one term only, into
    ''' dtPart3Tools.
    ''' </summary>
    Private Sub getPart3Tools()
        Dim str As String
        ' When Tag holds several term ids (for example "3,4" splits into 2 parts) or SelectedValue
        ' is -9999, the tool list is taken from gcnstTerm1Id. A single id such as "4" is used as
        ' it is. Or is not short-circuiting, so both sides are always evaluated.
        If (Split(cbocoScholasticTerm.Tag, ",").Length > 1) Or (cbocoScholasticTerm.SelectedValue = -9999L) Then
            ' Both branches end with two closing parentheses. The second one closes the outer
            ' bracket that opens the WHERE clause, so it must stay in whichever filter is built
            ' here.
            str = "((USACourseSubjectTrial.TermId)=" & gcnstTerm1Id & "))"
        Else
            str = "((USACourseSubjectTrial.TermId)=" & cbocoScholasticTerm.Tag & "))"
        End If

        ' Sorting by ToolOrder and then ToolName gives the tools their configured order.
        ' ShowToolInReportCard is returned so later code can decide which tools to show.
        strQry = " SELECT USACourseSubjectTrialTool.ToolId, USACourseSubjectTrial.TrialId,  " &
                 "USACourseSubject.SubjectId, USATrialMaster.TrialName, USAToolMaster.ToolName,  " &
                 "USACourseSubjectTrialTool.ShowToolInReportCard FROM USAToolMaster  " &
                 "INNER JOIN ((USATrialMaster INNER JOIN (((USACoursePart INNER JOIN USACourseSubject " &
                 "ON USACoursePart.CoursePartId =  USACourseSubject.CoursePartId) INNER JOIN USACourseSubjectAssessment " &
                 "ON USACourseSubject.CourseSubjectId =  USACourseSubjectAssessment.CourseSubjectId) " &
                 "INNER JOIN USACourseSubjectTrial ON USACourseSubjectAssessment.CourseSubjectAssessmentId =  " &
                 "USACourseSubjectTrial.CourseSubjectAssessmentId) ON USATrialMaster.TrialId =  " &
                 "USACourseSubjectTrial.TrialId) INNER JOIN USACourseSubjectTrialTool " &
                 "ON USACourseSubjectTrial.CourseSubjectTrialId =  " &
                 "USACourseSubjectTrialTool.CourseSubjectTrialId) ON USAToolMaster.ToolId = USACourseSubjectTrialTool.ToolId  " &
                 "WHERE (((USACoursePart.PartId)=" & gcnstPart3Id & ") And ((USACoursePart.CourseId)=" & cboCourse.SelectedValue & ") And " & str & " order by USACourseSubjectTrialTool.ToolOrder,USAToolMaster.ToolName"
        dtPart3Tools = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Loads each student's tool grade alongside the overall trial grade into dtPart3ToolMarks.
    ''' GradeMaster is joined twice, once for the trial detail and once as USAGradeMaster_1 for the
    ''' tool detail. All joins are inner, so an entry is dropped if either grade is missing. Unlike
    ''' getPart3Tools, this uses every term id in Tag.
    ''' </summary>
    Private Sub getPart3ToolMarks()
        strQry = " SELECT USATrialMarkEntryDet.AdmissionNo, USACourseSubjectTrialTool.ToolId, " &
                 "USACourseSubjectTrial.TrialId, USAGradeMaster.GradeName AS OverAllGrade, " &
                 "USAGradeMaster_1.GradeName AS ToolGrade, USACoursePart.PartId,USACourseSubjectTrial.TermId   " &
                 "FROM USACoursePart INNER JOIN (USACourseSubject INNER JOIN (USACourseSubjectAssessment INNER JOIN  " &
                 "(((USAGradeMaster INNER JOIN USATrialMarkEntryDet ON USAGradeMaster.GradeId = USATrialMarkEntryDet.GradeId)  " &
                 "INNER JOIN (((USACourseSubjectTrial INNER JOIN USATrialMarkEntry ON USACourseSubjectTrial.CourseSubjectTrialId =  " &
                 "USATrialMarkEntry.CourseSubjectTrialId) INNER JOIN USACourseSubjectTrialTool " &
                 "ON USACourseSubjectTrial.CourseSubjectTrialId = USACourseSubjectTrialTool.CourseSubjectTrialId) " &
                 "INNER JOIN (USAToolMarkEntryDet  INNER JOIN USAGradeMaster AS USAGradeMaster_1 " &
                 "ON USAToolMarkEntryDet.GradeId = USAGradeMaster_1.GradeId)  " &
                 "ON USACourseSubjectTrialTool.CourseSubjectTrialToolId = " &
                 "USAToolMarkEntryDet.CourseSubjectTrialToolId) ON  " &
                 "(USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId) And  " &
                 "(USATrialMarkEntryDet.TrialEntryDetId = USAToolMarkEntryDet.TrialEntryDetId))  " &
                 "INNER JOIN USATrialEntryBy ON USATrialMarkEntry.TrialEntryId = USATrialEntryBy.TrialEntryId) ON  " &
                 "USACourseSubjectAssessment.CourseSubjectAssessmentId = USACourseSubjectTrial.CourseSubjectAssessmentId) ON  " &
                 "(USACourseSubject.CourseSubjectId = USATrialMarkEntry.CourseSubjectId) And (USACourseSubject.CourseSubjectId =  " &
                 "USACourseSubjectAssessment.CourseSubjectId)) ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId " &
                 "WHERE USACourseSubjectTrial.TermId in (" & cbocoScholasticTerm.Tag & ") And DivisionId=" & cboDivision.SelectedValue & "  And AdmissionNo IN (" & strSelCont & ") And PartId=" & gcnstPart3Id
        dtPart3ToolMarks = getDataTable(strQry, conSchool)
    End Sub
    ''' <summary>
    ''' Shows curTot out of totCnt as a whole-percent value on pgbTermRC and its label. For example,
    ''' 3 of 8 gives 37.5 before ourRound. totCnt must be nonzero, because Decimal division by zero
    ''' throws. The result must also fall within the progress bar's range, or setting Value throws.
    ''' </summary>
    Private Sub setProgressBar(ByVal totCnt As Long, ByVal curTot As Decimal)
        Dim perVal As Decimal
        perVal = (curTot / totCnt) * 100
        perVal = ourRound(perVal)
        pgbTermRC.Value = perVal
        lblProgressPercentage.Text = ourRound(perVal) & "%"
    End Sub
    ''' <summary>
    ''' val selects the output: "E" exports, "U" exports and then clears the upload folders, and any
    ''' other value prints.
    ''' </summary>
    Private Sub ExportOrPrint(ByVal val As String)
        ' These paths are built from gDataPath before getPath() reassigns it further down, and
        ' they must be set before isValidExport checks that the files exist.
        CbscLogoPath = gDataPath & "LOGOS\USACBSELogo"
        schoolLogoPath = gDataPath & "LOGOS\USALogo"
        signaturePath = gDataPath & "LOGOS\Signature"
        address1 = getParams("USA_ADDRESS1", conReg)
        address2 = getParams("USA_ADDRESS2", conReg)
        address3 = getParams("USA_ADDRESS3", conReg)
        address4 = getParams("USA_ADDRESS4", conReg)
        ' This must run before isValidExport, because the class-teacher signature check reads
        ' classTeacherSignaturePath, which this call sets.
        getClassTeacherDetails()
        If isValidExport() = True Then
            ' Form values are saved only once validation has passed, so a rejected attempt leaves
            ' the saved settings unchanged.
            saveFormValues()
            gDataPath = getPath()
            ' Refers to the studentRegister table inside Register.mdb under the newly fetched
            ' gDataPath, in the bracketed external-database form that Access SQL accepts.
            dbStudentstr = "[" & gDataPath & "Register.mdb;pwd=YOUR_DB_PASSWORD].studentRegister"
            'Get the Data For Extracting the Part3 Tools Result
            getData()
            getCo_Scholastic_TermId()
            getPart2Subjects()
            getPart2TrialMarks()
            getPart3Subjects()
            getPart3TrialMarks()
            ' The tool tables are reloaded only when chkShowTools is ticked. Otherwise
            ' dtPart2Tools, dtPart3Tools and their mark tables keep whatever an earlier run left
            ' in them.
            If chkShowTools.Checked = True Then
                getPart2Tools()
                getPart2ToolMarks()
                getPart3Tools()
                getPart3ToolMarks()
            End If
            ' When noData is True, no output is produced and focus goes back to the student
            ' selection button.
            If noData = False Then
                If val = "E" Then
                    export(False, "E")
                ElseIf val = "U" Then
                    export(False, "U")
                    ' Each folder is deleted with everything in it, but only after export has
                    ' finished. The DirectoryExists guard stops a missing folder from throwing.
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TermReportCard") Then FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TermReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    If FileIO.FileSystem.DirectoryExists("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard") Then FileIO.FileSystem.DeleteDirectory("C:\SCPRN\TOWEB\RALLEREL\uploadTermReportCard", FileIO.DeleteDirectoryOption.DeleteAllContents)
                    uMsgI("Term Report Card uploading completed")
                Else
                    ' Print is the only path that passes True as the first argument to export.
                    export(True, "P")
                End If
            Else
                uMsgE("Mark Entry not generated")
                btnSelStudents.Focus()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Resets the signature path to "" on every call so a path from an earlier division is never
    ''' reused. If the division has no row, the path stays "" and File.Exists returns False, so a
    ''' ticked class-teacher signature then fails validation. The ClassTeacher value is appended as
    ''' the file name exactly as stored.
    ''' </summary>
    Private Sub getClassTeacherDetails()
        classTeacherSignaturePath = ""
        strQry = "SELECT Divisions.DivisionID, Divisions.ClassTeacher FROM Divisions where DivisionId=" & cboDivision.SelectedValue
        dtClassTeacher = getDataTable(strQry, conSchool)
        If dtClassTeacher.Rows.Count > 0 Then
            classTeacherSignaturePath = gDataPath & "linkedFiles/Staff/Signature/" & dtClassTeacher.Rows(0)("ClassTeacher")
        End If
    End Sub
    ''' <summary>
    ''' Runs the checks in order and stops at the first failure, so the user sees one message at a
    ''' time. For example, with no course selected and a missing logo, only "Select Course" is
    ''' shown.
    ''' </summary>
    Private Function isValidExport() As Boolean
        If cboCourse.SelectedValue = -99999L Then
            uMsgE("Select Course")
            cboCourse.Focus()
            isValidExport = False
        ElseIf cboDivision.SelectedValue = -99999L Then
            uMsgE("Select Division")
            cboDivision.Focus()
            isValidExport = False
        ElseIf strSelCont = Nothing Then
            uMsgE("Select Student")
            btnSelStudents.Focus()
            isValidExport = False
        ElseIf chkCBSELogo.Checked = True And Not File.Exists(CbscLogoPath) Then
            uMsgE("CBSE Logo Not Set")
            isValidExport = False
        ElseIf chkLogo.Checked = True And Not File.Exists(schoolLogoPath) Then
            uMsgE("School Logo Not Set")
            isValidExport = False
        ElseIf chkPrinciSignature.Checked = True And Not File.Exists(signaturePath) Then
            uMsgE("Principal Signature Not Set")
            isValidExport = False
        ElseIf chkClassTeacherSignature.Checked = True And Not File.Exists(classTeacherSignaturePath) Then
            uMsgE("Class Teacher Signature Not Set")
            isValidExport = False
        ElseIf CBSELogoNotValid() = True Then
            isValidExport = False
        ElseIf schoolLogoNotValid() = True Then
            isValidExport = False
        ElseIf studentPhotoNotValid() = True Then
            isValidExport = False
        Else
            isValidExport = True
        End If
    End Function
    ''' <summary>
    ''' Returns True, meaning not valid, when the CBSE logo is ticked and one of its position or
    ''' size boxes is blank. It checks Top, Left, Height and Width in that order, then reports and
    ''' focuses the first blank box. Only blank or whitespace text is caught; the text is not
    ''' checked for being a number.
    ''' </summary>
    Private Function CBSELogoNotValid() As Boolean
        If chkCBSELogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtCbseLogoTop.Text) = True Then
                uMsgE("Enter CBSE Logo Top")
                txtCbseLogoTop.Focus()
                CBSELogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoLeft.Text) = True Then
                uMsgE("Enter CBSE Logo Left")
                txtCbseLogoLeft.Focus()
                CBSELogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoHeight.Text) = True Then
                uMsgE("Enter CBSE Logo Height")
                txtCbseLogoHeight.Focus()
                CBSELogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtCbseLogoWidth.Text) = True Then
                uMsgE("Enter CBSE Logo Width")
                txtCbseLogoWidth.Focus()
                CBSELogoNotValid = True
            Else
                CBSELogoNotValid = False
            End If
        Else
            CBSELogoNotValid = False
        End If
    End Function

    ''' <summary>
    ''' Works like the CBSE check but in the order Height, Width, Left, Top. An unticked logo always
    ''' passes.
    ''' </summary>
    Private Function schoolLogoNotValid() As Boolean
        If chkLogo.Checked = True Then
            If String.IsNullOrWhiteSpace(txtLogoHeight.Text) = True Then
                uMsgE("Enter School Logo Height")
                txtLogoHeight.Focus()
                schoolLogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoWidth.Text) = True Then
                uMsgE("Enter School Logo Width")
                txtLogoWidth.Focus()
                schoolLogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoLeft.Text) = True Then
                uMsgE("Enter School Logo Left")
                txtLogoLeft.Focus()
                schoolLogoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtLogoTop.Text) = True Then
                uMsgE("Enter School Logo Top")
                txtLogoTop.Focus()
                schoolLogoNotValid = True
            Else
                schoolLogoNotValid = False
            End If
        Else
            schoolLogoNotValid = False
        End If
    End Function

    ''' <summary>
    ''' When the photo is ticked, Top and Left are always required. In manual mode both Height and
    ''' Width are required. In proportion mode only the shared txtPhotoHeightWidth box is required,
    ''' and its message names Height or Width according to the dimension radio button. If neither
    ''' mode is selected, only Top and Left are checked.
    ''' </summary>
    Private Function studentPhotoNotValid() As Boolean
        If chkStudentPhoto.Checked = True Then
            If String.IsNullOrWhiteSpace(txtPhotoTop.Text) = True Then
                uMsgE("Enter Student Photo Top")
                txtPhotoTop.Focus()
                studentPhotoNotValid = True
            ElseIf String.IsNullOrWhiteSpace(txtPhotoLeft.Text) = True Then
                uMsgE("Enter Student Photo Left")
                txtPhotoLeft.Focus()
                studentPhotoNotValid = True
            ElseIf rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeight.Text) = True Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeight.Focus()
                studentPhotoNotValid = True
            ElseIf rdbManualHW.Checked = True And String.IsNullOrWhiteSpace(txtPhotoWidth.Text) = True Then
                uMsgE("Enter Student Photo Width")
                txtPhotoWidth.Focus()
                studentPhotoNotValid = True
            ElseIf rdbAsPerProportion.Checked = True And rdbStudentPhotoHeight.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) = True Then
                uMsgE("Enter Student Photo Height")
                txtPhotoHeightWidth.Focus()
                studentPhotoNotValid = True
            ElseIf rdbAsPerProportion.Checked = True And rdbStudentPhotoWidth.Checked = True And String.IsNullOrWhiteSpace(txtPhotoHeightWidth.Text) = True Then
                uMsgE("Enter Student Photo Width")
                txtPhotoHeightWidth.Focus()
                studentPhotoNotValid = True
            Else
                studentPhotoNotValid = False
            End If
        Else
            studentPhotoNotValid = False
        End If
    End Function
    ''' <summary>
    ''' rowNum and colNum are passed as the two corner arguments of Worksheet.Range, so they are
    ''' cell addresses rather than numbers. For example, "A1" and "D1" with merge set to True merge
    ''' A1:D1 into one cell.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, _
                                ByVal HAlign As Boolean, ByVal val As String, Optional ByVal wrap As Boolean = False, Optional ByVal rgbColors As String = "", Optional ByVal italics As Boolean = False)
        Dim xRange As Microsoft.Office.Interop.Excel.Range = xlsheet.Range(rowNum, colNum)

        ' Merging comes before the value is written, so the value fills the whole merged area.
        If merge = True Then xRange.Merge()
        If bold = True Then xRange.Font.Bold = True
        If italics = True Then xRange.Font.Italic = True
        xRange.Font.Size = fontSize

        If HAlign = True Then
            ' GetHashCode on the enum returns its underlying integer, which is the value Excel
            ' expects for alignment.
            xRange.HorizontalAlignment = XlHAlign.xlHAlignCenter.GetHashCode
        Else
            xRange.HorizontalAlignment = XlHAlign.xlHAlignLeft.GetHashCode
        End If
        xRange.VerticalAlignment = XlVAlign.xlVAlignCenter.GetHashCode

        xRange.Value = val

        If wrap = True Then xRange.WrapText = True


        ' rgbColors is expected as "r,g,b", for example "255,255,0" becomes RGB(255,255,0). Fewer
        ' than three parts throws when the array is indexed, and the strings convert to Integer
        ' implicitly.
        If Not rgbColors = "" Then
            Dim arRGB() As String
            arRGB = Split(rgbColors, ",")
            xRange.Interior.Color = RGB(arRGB(0), arRGB(1), arRGB(2))
        End If


        ' This clears only this local reference to the range.
        xRange = Nothing
    End Sub
    ''' <summary>
    ''' Reads the first tot grade points (1 to 3) from the comma-separated val, takes the highest,
    ''' and returns the GradeName whose GradePoint matches, or "" when none matches. Any entries
    ''' beyond tot are ignored. If there are fewer entries than tot, indexing throws. A tot outside
    ''' 1 to 3 leaves maxVal at 0.
    ''' </summary>
    Private Function getBestValue(ByVal val As String, ByVal tot As Integer) As String
        Dim arVal() As String = Split(val, ",")
        Dim maxVal As Integer
        Dim dr() As DataRow
        If tot = 1 Then
            Dim initialValue As Integer
            ' Assigning the Decimal to an Integer rounds it, using banker's rounding in VB, so 2.5
            ' becomes 2 before any comparison.
            initialValue = Convert.ToDecimal(arVal(0))
            maxVal = initialValue
        ElseIf tot = 2 Then
            Dim initialValue As Integer
            Dim secondValue As Integer
            initialValue = Convert.ToDecimal(arVal(0))
            secondValue = Convert.ToDecimal(arVal(1))
            If initialValue > secondValue Then
                maxVal = initialValue
            Else
                maxVal = secondValue
            End If
        ElseIf tot = 3 Then
            Dim initialValue As Integer
            Dim secondValue As Integer
            Dim thirdValue As Integer
            initialValue = Convert.ToDecimal(arVal(0))
            secondValue = Convert.ToDecimal(arVal(1))
            thirdValue = Convert.ToDecimal(arVal(2))
            ' Trace for "2,4,3" with tot 3: 2 > 4 is False, then 4 > 3 is True, so maxVal is 4.
            If initialValue > secondValue Then
                If initialValue > thirdValue Then
                    maxVal = initialValue
                Else
                    maxVal = thirdValue
                End If
            ElseIf secondValue > thirdValue Then
                maxVal = secondValue
            Else
                maxVal = thirdValue
            End If
        End If
        dr = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & maxVal)
        If dr.Length > 0 Then
            getBestValue = dr(0)("GradeName")
        Else
            getBestValue = ""
        End If
    End Function
    ''' <summary>
    ''' Averages the first tot grade points (1 to 3), rounds any fractional result up, and looks the
    ''' result up as a GradePoint. Each value is rounded to an Integer before averaging.
    ''' </summary>
    Private Function getAvgValue(ByVal val As String, ByVal tot As Integer) As String
        Dim arVal() As String = Split(val, ",")
        Dim avgVal As Decimal
        Dim dr() As DataRow
        If tot = 1 Then
            Dim initialValue As Integer
            initialValue = Convert.ToDecimal(arVal(0))
            avgVal = initialValue
        ElseIf tot = 2 Then
            Dim initialValue As Integer
            Dim secondValue As Integer
            initialValue = Convert.ToDecimal(arVal(0))
            secondValue = Convert.ToDecimal(arVal(1))
            ' For "3,4" this gives 3.5. Integer division with / produces a fractional result,
            ' which is kept in the Decimal.
            avgVal = (initialValue + secondValue) / tot
        ElseIf tot = 3 Then
            Dim initialValue As Integer
            Dim secondValue As Integer
            Dim thirdValue As Integer
            initialValue = Convert.ToDecimal(arVal(0))
            secondValue = Convert.ToDecimal(arVal(1))
            thirdValue = Convert.ToDecimal(arVal(2))
            avgVal = (initialValue + secondValue + thirdValue) / tot
        End If
        ' A fractional average rounds up: 3.5 becomes 4 and 5/3 (about 1.67) becomes 2. A whole
        ' average such as 3 is left as it is. A zero average is raised to 1, so the lookup never
        ' searches for GradePoint 0.
        If avgVal = 0 Or avgVal - Int(avgVal) > 0 Then
            avgVal = Int(avgVal) + 1
        End If
        ' avgVal is always a whole number here, so the filter reads like "GradePoint=4". If no
        ' grade row has that point, the function returns "".
        dr = dtGradeDetails_Co_Scholastic.Select("GradePoint=" & avgVal)
        If dr.Length > 0 Then
            getAvgValue = dr(0)("GradeName")
        Else
            getAvgValue = ""
        End If
    End Function

End Class
