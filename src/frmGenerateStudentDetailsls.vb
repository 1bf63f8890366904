''' <summary>
''' Builds an Excel export of the active students in a chosen course, and optionally one division,
''' with one student per row showing registration, family, subject, income and contact details. The
''' course combo offers only courses whose ConfirmCourse is 9 or 11. getConfirmCourse turns the
''' chosen course into the confirmCourse9/confirmCourse11 flags, which name the sheet and the saved
''' file. When Generate is clicked, generate runs the queries into the form-level tables dt, dt2,
''' dtsub, dtOption and dtannual, adds derived columns such as NAME1, DOB2 and ANLINC, and fills the
''' shared sub/med fields. Only after that does it call generateXl, which reads all of that state,
''' writes one sheet row per dt row, and then makes further passes matched by AdmissionNo; every
''' cell write goes through setCellValues.
''' </summary>
Public Class frmGenerateStudentDetailsls
    ''' <summary>
    ''' School number read from the registration parameters at the start of generate. It is written
    ''' into column A of every data row and is used as the prefix of the saved file name.
    ''' </summary>
    Private schoolno As String

    ''' <summary>
    ''' Running serial written into column B as five digits. generateXl resets it to 1 after its row
    ''' loop, so the next export starts again at 00001.
    ''' </summary>
    Dim slno1 As Integer = 1, valP As Double
    ''' <summary>
    ''' sub1 to sub7 hold the subject codes taken from dtsub rows 0 to 6, and med1 to med7 hold "1"
    ''' when that code is present or empty otherwise. They are set once per export in generate and
    ''' written unchanged into every student row.
    ''' </summary>
    Dim slno2, strQry, strQry1, strQry2, strQry3, strQry4, left, test1, test2, test3 As String, admnos As String = "", sub1 As String, sub2 As String, sub3 As String, sub4 As String, sub5 As String, sub6 As String, sub7 As String,
        med1 As String, med2 As String, med3 As String, med4 As String, med5 As String, med6 As String, med7 As String

    ''' <summary>
    ''' Result tables shared between generate, which fills them, and generateXl, which reads them.
    ''' generateXl must not run until generate has loaded them for the current selection.
    ''' </summary>
    Dim dt As New DataTable, dt2 As New DataTable, dtsub As New DataTable, dtlast As New DataTable, dtOption As New DataTable, dtInc As New DataTable, dtannual As New DataTable
    Dim appXL As Microsoft.Office.Interop.Excel.Application
    Dim wbXl As Microsoft.Office.Interop.Excel.Workbook
    Dim wsXl As Microsoft.Office.Interop.Excel.Worksheet
    Dim d, d1 As Date
    ''' <summary>
    ''' Row arrays returned by DataTable.Select when looking up a student's rows in dt2, dtannual
    ''' and dt by AdmissionNo.
    ''' </summary>
    Dim drA(), drB(), drC(), drD() As DataRow
    ''' <summary>
    ''' xRow is the sheet row currently being written. Row 1 holds the headers, so student data
    ''' starts at row 2.
    ''' </summary>
    Dim xRow As Long, strError As String, PValues, rgbColor As String
    ''' <summary>
    ''' Set by getConfirmCourse from the selected course. When confirmCourse9 is True the sheet is
    ''' named CLASSIX and the file uses Class_IX; otherwise the XI names are used.
    ''' </summary>
    Dim confirmCourse9 As Boolean, confirmCourse11 As Boolean

    ''' <summary>
    ''' Runs once on load. The course list is filled first because fillDivisions and
    ''' getConfirmCourse both read cboCourse.SelectedValue.
    ''' </summary>
    Private Sub initcombo()
        fillCourse()
        fillDivisions()
        getConfirmCourse()

        Label3.Visible = False
        Label4.Visible = False
        ProgressBar1.Visible = False
    End Sub

    Private Sub fillCourse()

        ' The old binding is dropped before the list is bound again.
        cboCourse.DataSource = Nothing

        ' Limits the list to courses whose ConfirmCourse is '9' or '11', the two cases that
        ' getConfirmCourse and generateXl distinguish.
        ucboFillBySort("CourseID", "Description", " Courses WHERE ConfirmCourse in('9','11')", cboCourse, conSchool, False, False, False, False, False, "2", "Asc", "CourseOrder", Nothing)
    End Sub

    Private Sub fillDivisions()

        CboDivision.DataSource = Nothing

        ' -99999 is treated here as no course chosen. The filter 1=2 is never true, so the
        ' division list is bound with no rows.
        If cboCourse.SelectedValue = -99999 Then
            ucboFillBySort("DivisionID", "Description", "Divisions where 1=2", CboDivision, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        Else
            ' Otherwise the divisions of the selected course are listed in Divisions.SlOrder
            ' order.
            ucboFillBySort("DivisionID", "Description", "Divisions WHERE CourseID=" & CLng(cboCourse.SelectedValue), CboDivision, conSchool, True, False, False, False, False, "2", "Asc", "Divisions.SlOrder", Nothing)
        End If


    End Sub

    ''' <summary>
    ''' Reads the selected course's ConfirmCourse value and sets the two flags so that exactly one
    ''' of them is True when the course row is found.
    ''' </summary>
    Private Sub getConfirmCourse()
        Dim sSQL As String, dtTemp As New DataTable

        sSQL = "SELECT ConfirmCourse" & " FROM " &
            " Courses WHERE CourseID=" & CLng(cboCourse.SelectedValue)

        dtTemp = getDataTable(sSQL, Nothing, Nothing)

        If dtTemp.Rows.Count > 0 Then
            ' Any value other than gcnstCourseNine is treated as the class XI case.
            If dtTemp.Rows(0)("ConfirmCourse") = gcnstCourseNine Then
                confirmCourse9 = True
                confirmCourse11 = False
            Else
                confirmCourse11 = True
                confirmCourse9 = False
            End If
        Else
            ' When no course row is found, only confirmCourse9 is set; confirmCourse11 keeps
            ' whatever value it held before.
            confirmCourse9 = True
        End If
    End Sub

    ''' <summary>
    ''' Looks up the CoursePartId that links a course to a part. generate passes gcnstPart1Id so the
    ''' subject list is limited to that part of the course.
    ''' </summary>
    Public Function getCoursePartId(ByVal cn As OleDb.OleDbConnection, ByVal CourseId As Long, ByVal PartId As Long) As Long
        Dim strsql As String, cmd As OleDb.OleDbCommand, CoursePartId As Long
        strsql = "SELECT CoursePartId From USACoursePart  WHERE CourseId=" & CourseId & " AND PartId =" & PartId
        cmd = New OleDb.OleDbCommand(strsql, cn)
        ' A DBNull result gives -1. When no row matches, ExecuteScalar returns Nothing, which is
        ' not DBNull, and assigning Nothing to a Long yields 0, so the caller gets 0 in that case
        ' rather than -1.
        If Not IsDBNull(cmd.ExecuteScalar) Then
            CoursePartId = cmd.ExecuteScalar()
        Else
            CoursePartId = -1
        End If
        Return CoursePartId
    End Function

    ''' <summary>
    ''' Creates a new Excel workbook and fills one sheet from the tables and fields prepared by
    ''' generate, then saves it under a class- and year-based name and releases the Excel objects.
    ''' </summary>
    Private Sub generateXl()


        Dim misval As Object = System.Reflection.Missing.Value
        appXL = CreateObject("Excel.Application")
        wbXl = appXL.Workbooks.Add
        ' These locals hide the form-level wsXl field for the rest of this method.
        Dim wsXl As Microsoft.Office.Interop.Excel.Worksheet
        Dim wsXlNEW As Microsoft.Office.Interop.Excel.Worksheet
        Try
        With wbXl.Worksheets
            ' Both sheets are inserted before the current first sheet. wsXlNEW, added last, ends
            ' up first and is the only sheet written to.
            wsXl = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
            'Add new worksheet
            wsXlNEW = .Add(.Item(1), Type.Missing, Type.Missing, Type.Missing)
        End With
        wsXlNEW.Cells.Font.Name = "Arial"
        wsXlNEW.Columns.WrapText = True

        ' The sheet name follows the course flag set by getConfirmCourse.
        If confirmCourse9 = True Then
            wsXlNEW.Name = "CLASSIX"
        Else
            wsXlNEW.Name = "CLASSXI"
        End If
        Dim dirPath As String
        dirPath = My.Application.Info.DirectoryPath

        ' Sets 32 widths, matching the 32 header columns A to AF written below.
        xlSetColumnWidth(wsXlNEW, 1, {8.47, 9.71, 15.86, 9.71, 41.5, 37.86, 37.86, 8.43, 8.43, 12.43, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 8.71, 12.41, 11.71, 10.71, 10.71, 10.71, 10.71, 33.29, 25.4})

        xRow = 1
        ' Header cells get a grey fill and a border. setCellValues applies fill and border only
        ' when this colour string is not empty.
        rgbColor = "155, 155, 155"
        ' Every header cell is bold, 10 point and centred.
        setCellValues(wsXlNEW, "A" & xRow, "A" & xRow, True, True, 10, True, "SCH_NO", True, rgbColor)
        setCellValues(wsXlNEW, "B" & xRow, "B" & xRow, True, True, 10, True, "SERIAL", True, rgbColor)
        setCellValues(wsXlNEW, "C" & xRow, "C" & xRow, True, True, 10, True, "IREGDNO", True, rgbColor)
        setCellValues(wsXlNEW, "D" & xRow, "D" & xRow, True, True, 10, True, "CAT", True, rgbColor)
        setCellValues(wsXlNEW, "E" & xRow, "E" & xRow, True, True, 10, True, "CNAME", True, rgbColor)
        setCellValues(wsXlNEW, "F" & xRow, "F" & xRow, True, True, 10, True, "MNAME", True, rgbColor)
        setCellValues(wsXlNEW, "G" & xRow, "G" & xRow, True, True, 10, True, "FNAME", True, rgbColor)
        setCellValues(wsXlNEW, "H" & xRow, "H" & xRow, True, True, 10, True, "SEX", True, rgbColor)
        setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, True, 10, True, "CAST", True, rgbColor)
        setCellValues(wsXlNEW, "J" & xRow, "J" & xRow, True, True, 10, True, "HANDICAP", True, rgbColor)
        setCellValues(wsXlNEW, "K" & xRow, "K" & xRow, True, True, 10, True, "SUB1", True, rgbColor)
        setCellValues(wsXlNEW, "L" & xRow, "L" & xRow, True, True, 10, True, "SUB2", True, rgbColor)
        setCellValues(wsXlNEW, "M" & xRow, "M" & xRow, True, True, 10, True, "MED2", True, rgbColor)
        setCellValues(wsXlNEW, "N" & xRow, "N" & xRow, True, True, 10, True, "SUB3", True, rgbColor)
        setCellValues(wsXlNEW, "O" & xRow, "O" & xRow, True, True, 10, True, "MED3", True, rgbColor)
        setCellValues(wsXlNEW, "P" & xRow, "P" & xRow, True, True, 10, True, "SUB4", True, rgbColor)
        setCellValues(wsXlNEW, "Q" & xRow, "Q" & xRow, True, True, 10, True, "MED4", True, rgbColor)
        setCellValues(wsXlNEW, "R" & xRow, "R" & xRow, True, True, 10, True, "SUB5", True, rgbColor)
        setCellValues(wsXlNEW, "S" & xRow, "S" & xRow, True, True, 10, True, "MED5", True, rgbColor)
        setCellValues(wsXlNEW, "T" & xRow, "T" & xRow, True, True, 10, True, "SUB6", True, rgbColor)
        setCellValues(wsXlNEW, "U" & xRow, "U" & xRow, True, True, 10, True, "MED6", True, rgbColor)
        setCellValues(wsXlNEW, "V" & xRow, "V" & xRow, True, True, 10, True, "SUB7", True, rgbColor)
        setCellValues(wsXlNEW, "W" & xRow, "W" & xRow, True, True, 10, True, "MED7", True, rgbColor)
        setCellValues(wsXlNEW, "X" & xRow, "X" & xRow, True, True, 10, True, "D_O_B", True, rgbColor)
        setCellValues(wsXlNEW, "Y" & xRow, "Y" & xRow, True, True, 10, True, "ANNUAL_INC", True, rgbColor)
        setCellValues(wsXlNEW, "Z" & xRow, "Z" & xRow, True, True, 10, True, "ONLY_CHILD", True, rgbColor)
        setCellValues(wsXlNEW, "AA" & xRow, "AA" & xRow, True, True, 10, True, "ADM_SRL", True, rgbColor)
        setCellValues(wsXlNEW, "AB" & xRow, "AB" & xRow, True, True, 10, True, "ADM_DATE", True, rgbColor)
        setCellValues(wsXlNEW, "AC" & xRow, "AC" & xRow, True, True, 10, True, "MINORITY", True, rgbColor)
        setCellValues(wsXlNEW, "AD" & xRow, "AD" & xRow, True, True, 10, True, "MOBILENO", True, rgbColor)
        setCellValues(wsXlNEW, "AE" & xRow, "AE" & xRow, True, True, 10, True, "EMAILID", True, rgbColor)
        setCellValues(wsXlNEW, "AF" & xRow, "AF" & xRow, True, True, 10, True, "AADHAR", True, rgbColor)

        ' Student i of dt goes to sheet row i + 2. The later passes rely on this same mapping to
        ' find a student's row.
        xRow = 2

        ' ProgressBar.Value must stay between 0 and Maximum. Here Maximum is the student list
        ' row count, and Value runs up to dt.Rows.Count - 1, so it never goes past Maximum.
        ProgressBar1.Maximum = dt.Rows.Count

        ' First pass: writes one sheet row per dt row, covering the fixed cells and the values
        ' found by AdmissionNo in dtannual and dt2.
        For i As Integer = 0 To dt.Rows.Count - 1
            ProgressBar1.Visible = True
            ProgressBar1.Value = i
            Label3.Visible = True
            ' Columns A to C of each data row get a lighter grey fill. rgbColor is cleared after
            ' column C, so every later cell in the row, and every cell written by the later
            ' passes, has no fill or border.
            rgbColor = "170, 170, 170"
            Label3.Text = "Generating..."

            ' For example, slno1 = 7 gives "00007".
            slno2 = Format(slno1, "00000").ToString()
            setCellValues(wsXlNEW, "A" & xRow, "A" & xRow, True, True, 10, True, schoolno, True, rgbColor)

            ' Setting the text format before writing keeps the serial's leading zeros. The same
            ' pattern is used for the registration number, subject codes, mobile number, dates and
            ' UID.
            wsXlNEW.Cells.Range("B" & xRow, "B" & xRow).NumberFormat = "@"
            setCellValues(wsXlNEW, "B" & xRow, "B" & xRow, True, True, 10, True, slno2, True, rgbColor)

            If uNullStr(dt.Rows(i)("CBSERegNo")) <> "" Then
                wsXlNEW.Cells.Range("C" & xRow, "C" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "C" & xRow, "C" & xRow, True, True, 10, True, dt.Rows(i)("CBSERegNo"), True, rgbColor)
            Else
                setCellValues(wsXlNEW, "C" & xRow, "C" & xRow, True, True, 10, True, "", True, rgbColor)
            End If
            rgbColor = ""

            ' Columns D, J, Z and AC are always written empty in this export.
            setCellValues(wsXlNEW, "D" & xRow, "D" & xRow, True, False, 10, True, "", True, rgbColor)

            ' E shows NAME1, the copy of Name made in generate. setCellValues is called with
            ' HAlign True, which centres the cell, so the xlLeft set after the call is the one
            ' that stays.
            wsXlNEW.Range("E" & xRow, "E" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            setCellValues(wsXlNEW, "E" & xRow, "E" & xRow, True, False, 10, True, dt.Rows(i)("NAME1"), True, rgbColor)
            wsXlNEW.Range("E" & xRow, "E" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            ' F and G are written further down with HAlign True, so each of those writes is again
            ' followed by a left alignment.
            wsXlNEW.Range("F" & xRow, "F" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
            wsXlNEW.Range("G" & xRow, "G" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft

            setCellValues(wsXlNEW, "H" & xRow, "H" & xRow, True, False, 10, True, dt.Rows(i)("Gender"), True, rgbColor)
            setCellValues(wsXlNEW, "J" & xRow, "J" & xRow, True, False, 10, True, "", True, rgbColor)

            ' The subject columns take the same course-wide codes from sub1 and sub3 to sub7 on
            ' every row. Column L is filled per student from the option pass instead.
            If uNullStr(sub1) <> "" Then
                wsXlNEW.Cells.Range("K" & xRow, "K" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "K" & xRow, "K" & xRow, True, False, 10, True, sub1, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "K" & xRow, "K" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            If uNullStr(sub3) <> "" Then
                wsXlNEW.Cells.Range("N" & xRow, "N" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "N" & xRow, "N" & xRow, True, False, 10, True, sub3, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "N" & xRow, "N" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            ' Each MED column receives "1" when the matching subject code exists and is empty
            ' otherwise, as decided in generate.
            setCellValues(wsXlNEW, "O" & xRow, "O" & xRow, True, False, 10, True, med3, True, rgbColor)

            If uNullStr(sub4) <> "" Then
                wsXlNEW.Cells.Range("P" & xRow, "P" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "P" & xRow, "P" & xRow, True, False, 10, True, sub4, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "P" & xRow, "P" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            setCellValues(wsXlNEW, "Q" & xRow, "Q" & xRow, True, False, 10, True, med4, True, rgbColor)

            If uNullStr(sub5) <> "" Then
                wsXlNEW.Cells.Range("R" & xRow, "R" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "R" & xRow, "R" & xRow, True, False, 10, True, sub5, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "R" & xRow, "R" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            setCellValues(wsXlNEW, "S" & xRow, "S" & xRow, True, False, 10, True, med5, True, rgbColor)

            If uNullStr(sub6) <> "" Then
                wsXlNEW.Cells.Range("T" & xRow, "T" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "T" & xRow, "T" & xRow, True, False, 10, True, sub6, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "T" & xRow, "T" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            setCellValues(wsXlNEW, "U" & xRow, "U" & xRow, True, False, 10, True, med6, True, rgbColor)

            If uNullStr(sub7) <> "" Then
                wsXlNEW.Cells.Range("V" & xRow, "V" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "V" & xRow, "V" & xRow, True, False, 10, True, sub7, True, rgbColor)
            Else
                setCellValues(wsXlNEW, "V" & xRow, "V" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            setCellValues(wsXlNEW, "W" & xRow, "W" & xRow, True, False, 10, True, med7, True, rgbColor)


            setCellValues(wsXlNEW, "Z" & xRow, "Z" & xRow, True, False, 10, True, "", True, rgbColor)

            If uNullStr(dt.Rows(i)("AdmissionNoActual")) <> "" Then
                setCellValues(wsXlNEW, "AA" & xRow, "AA" & xRow, True, False, 10, True, dt.Rows(i)("AdmissionNoActual"), True, rgbColor)
            Else
                setCellValues(wsXlNEW, "AA" & xRow, "AA" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            setCellValues(wsXlNEW, "AC" & xRow, "AC" & xRow, True, False, 10, True, "", True, rgbColor)

            If uNullStr(dt.Rows(i)("GMobileno")) <> "" Then
                wsXlNEW.Cells.Range("AD" & xRow, "AD" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "AD" & xRow, "AD" & xRow, True, False, 10, True, dt.Rows(i)("GMobileno"), True, rgbColor)
            Else
                wsXlNEW.Cells.Range("AD" & xRow, "AD" & xRow).NumberFormat = "@"
                setCellValues(wsXlNEW, "AD" & xRow, "AD" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            If uNullStr(dt.Rows(i)("GEmail")) <> "" Then
                setCellValues(wsXlNEW, "AE" & xRow, "AE" & xRow, True, False, 10, True, dt.Rows(i)("GEmail"), True, rgbColor)
            Else
                setCellValues(wsXlNEW, "AE" & xRow, "AE" & xRow, True, False, 10, True, "", True, rgbColor)
            End If

            ' Income lookup by a numeric filter on AdmissionNo. When the student has no dtannual
            ' row, column Y is not written at all.
            drC = dtannual.Select("AdmissionNo=" & dt.Rows(i)("AdmissionNo"))

            If drC.Count > 0 Then
                If uNullStr(drC(0)("ANLINC")) <> "" Then
                    ' ANLINC is a text column. A value of "0" compares equal to 0 and is written
                    ' as blank, so a zero income shows as an empty cell.
                    If uNullStr(drC(0)("ANLINC")) <> 0 Then
                        setCellValues(wsXlNEW, "Y" & xRow, "Y" & xRow, True, False, 10, True, drC(0)("ANLINC"), True, rgbColor)
                    Else
                        setCellValues(wsXlNEW, "Y" & xRow, "Y" & xRow, True, False, 10, True, "", True, rgbColor)
                    End If
                Else
                    setCellValues(wsXlNEW, "Y" & xRow, "Y" & xRow, True, False, 10, True, "", True, rgbColor)
                End If
            End If

            ' Register details come from dt2. When the student has no register row, F, G, X, AB
            ' and the text format of L are left untouched.
            drA = dt2.Select("AdmissionNo=" & dt.Rows(i)("AdmissionNo"))

            If drA.Count > 0 Then
                wsXlNEW.Cells.Range("L" & xRow, "L" & xRow).NumberFormat = "@"
                ' Mother and father names are written only when both are present; if either is
                ' missing, both cells are blank. Column M also gets "1" here, and the option pass
                ' may overwrite it.
                If uNullStr(drA(0)("MNAME")) <> "" And uNullStr(drA(0)("FNAME")) <> "" Then
                    setCellValues(wsXlNEW, "F" & xRow, "F" & xRow, True, False, 10, True, drA(0)("MNAME"), True, rgbColor)
                    wsXlNEW.Range("F" & xRow, "F" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    setCellValues(wsXlNEW, "G" & xRow, "G" & xRow, True, False, 10, True, drA(0)("FNAME"), True, rgbColor)
                    wsXlNEW.Range("G" & xRow, "G" & xRow).HorizontalAlignment = Microsoft.Office.Interop.Excel.Constants.xlLeft
                    setCellValues(wsXlNEW, "M" & xRow, "M" & xRow, True, False, 10, True, "1", True, rgbColor)
                Else
                    setCellValues(wsXlNEW, "F" & xRow, "F" & xRow, True, False, 10, True, "", True, rgbColor)
                    setCellValues(wsXlNEW, "G" & xRow, "G" & xRow, True, False, 10, True, "", True, rgbColor)
                End If

                ' Same filter as drA, so drB(0) is the same register row.
                drB = dt2.Select("AdmissionNo=" & dt.Rows(i)("AdmissionNo"))
                ' DOB2 and AdmissionDate2 are the ddMMyyyy strings built in generate. They are
                ' written as text so a day below 10 keeps its leading zero.
                If uNullStr(drB(0)("DOB2")) <> "" Then
                    wsXlNEW.Cells.Range("X" & xRow, "X" & xRow).NumberFormat = "@"
                    setCellValues(wsXlNEW, "X" & xRow, "X" & xRow, True, False, 10, True, drB(0)("DOB2"), True, rgbColor)
                Else
                    setCellValues(wsXlNEW, "X" & xRow, "X" & xRow, True, False, 10, True, "", True, rgbColor)
                End If

                If uNullStr(drB(0)("AdmissionDate2")) <> "" Then
                    wsXlNEW.Cells.Range("AB" & xRow, "AB" & xRow).NumberFormat = "@"
                    setCellValues(wsXlNEW, "AB" & xRow, "AB" & xRow, True, False, 10, True, drB(0)("AdmissionDate2"), True, rgbColor)
                Else
                    setCellValues(wsXlNEW, "AB" & xRow, "AB" & xRow, True, False, 10, True, "", True, rgbColor)

                End If
            End If

            ' Row and serial advance together, so the serial in column B always equals the sheet
            ' row minus one.
            xRow += 1
            slno1 += 1
        Next

        ' Reset so the serial restarts at 00001 on the next export.
        slno1 = 1

        ' Second pass, for optional subjects. For each dtOption row, every dt row is scanned with
        ' xRow advancing in step, so a match at dt index j writes to sheet row j + 2. A student
        ' with several option rows ends up with the last one in dtOption order; a student with
        ' none keeps whatever the first pass left in L and M.
        For i As Integer = 0 To dtOption.Rows.Count - 1
            xRow = 2
            For j As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(j)("AdmissionNo") = dtOption.Rows(i)("AdmissionNo") Then
                    If uNullStr(dtOption.Rows(i)("SubjectCode")) <> "" Then
                        wsXlNEW.Cells.Range("L" & xRow, "L" & xRow).NumberFormat = "@"
                        setCellValues(wsXlNEW, "L" & xRow, "L" & xRow, True, False, 10, True, dtOption.Rows(i)("SubjectCode"), True, rgbColor)
                        ' M is set to "1" whenever a code is written to L.
                        setCellValues(wsXlNEW, "M" & xRow, "M" & xRow, True, False, 10, True, "1", True, rgbColor)
                    Else
                        setCellValues(wsXlNEW, "L" & xRow, "L" & xRow, True, False, 10, True, "", True, rgbColor)
                        setCellValues(wsXlNEW, "M" & xRow, "M" & xRow, True, False, 10, True, "", True, rgbColor)
                    End If
                End If
                xRow += 1
            Next
        Next

        ' Third pass: maps the register's Reservation text to a one-letter code in column I, using
        ' the same row matching as the option pass.
        For i As Integer = 0 To dt2.Rows.Count - 1
            xRow = 2
            For k As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(k)("AdmissionNo") = dt2.Rows(i)("AdmissionNo") Then
                    If uNullStr(dt2.Rows(i)("Reservation")) <> "" Then
                        If uNullStr(dt2.Rows(i)("Reservation")) <> "" Then
                            ' General gives G, SC gives C, ST gives T, OBC and OEC both give O,
                            ' and any other text gives an empty cell.
                            If dt2.Rows(i)("Reservation") = "General" Then
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "G", True, rgbColor)
                            ElseIf dt2.Rows(i)("Reservation") = "SC" Then
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "C", True, rgbColor)
                            ElseIf dt2.Rows(i)("Reservation") = "ST" Then
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "T", True, rgbColor)
                            ElseIf dt2.Rows(i)("Reservation") = "OBC" Then
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "O", True, rgbColor)
                            ElseIf dt2.Rows(i)("Reservation") = "OEC" Then
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "O", True, rgbColor)
                            Else
                                setCellValues(wsXlNEW, "I" & xRow, "I" & xRow, True, False, 10, True, "", True, rgbColor)
                            End If
                        End If
                    End If
                End If
                xRow += 1
            Next
        Next

        ' Fourth pass: writes the UID from dt2 into column AF as text, matched by AdmissionNo to
        ' the student's sheet row.
        For i As Integer = 0 To dt2.Rows.Count - 1
            xRow = 2
            For j As Integer = 0 To dt.Rows.Count - 1
                If dt.Rows(j)("AdmissionNo") = dt2.Rows(i)("AdmissionNo") Then
                    If uNullStr(dt2.Rows(i)("UID")) <> "" Then
                        wsXlNEW.Cells.Range("AF" & xRow, "AF" & xRow).NumberFormat = "@"
                        setCellValues(wsXlNEW, "AF" & xRow, "AF" & xRow, True, False, 10, True, dt2.Rows(i)("UID"), True, rgbColor)
                    Else
                        setCellValues(wsXlNEW, "AF" & xRow, "AF" & xRow, True, False, 10, True, "", True, rgbColor)
                    End If
                End If
                xRow += 1
            Next
        Next

        Dim year As Integer
        Dim Year1 As String
        ' The file name carries the year after the current one.
        year = Date.Now.Year
        year += 1
        Year1 = year.ToString()

        Dim file_name As String

        ' For example, school number S with the class IX flag gives S_Class_IX_ followed by that
        ' year.
        If confirmCourse9 = True Then
            file_name = schoolno & "_Class_IX_" & Year1.ToString()
        Else
            file_name = schoolno & "_Class_XI_" & Year1.ToString()
        End If

        Label3.Text = "Completed"
        ' The Excel objects are released only after xlSaveFileName returns.
        xlSaveFileName(appXL, wbXl, wsXlNEW, False, "Print Preview", False, file_name)
        Catch
            ' On any failure the Excel objects are released before the exception is rethrown to
            ' btnGenerate_Click, which reports it. In that case the progress bar and labels are
            ' not hidden here.
            clearExcelObjects(appXL, wbXl, wsXl, wsXlNEW, misval, Nothing)
            Throw
        End Try
        ' Success path: release the Excel objects, then hide the progress controls.
        clearExcelObjects(appXL, wbXl, wsXl, wsXlNEW, misval, Nothing)

        ProgressBar1.Visible = False
        Label3.Visible = False
        Label4.Visible = False
    End Sub

    ''' <summary>
    ''' Writes one value into the range spanned by two cell addresses, despite the parameter names
    ''' rowNum and colNum. It then applies merge, font, alignment and wrap, plus a fill colour and
    ''' border when a colour is given.
    ''' </summary>
    Private Sub setCellValues(ByVal xlsheet As Microsoft.Office.Interop.Excel.Worksheet, ByVal rowNum As String, ByVal colNum As String, ByVal merge As Boolean, ByVal bold As Boolean, ByVal fontSize As Integer, ByVal HAlign As Boolean, ByVal val As String, ByVal wrap As Boolean, ByVal rgbColors As String, Optional italics As Boolean = False)
        'purpose 
        'to avoid setting the same cell references 
        Dim rng As Microsoft.Office.Interop.Excel.Range

        rng = xlsheet.Range(rowNum, colNum)
        'set merge if required, can also be used to select a single cell

        If merge = True Then
            rng.Merge()
        End If

        'now set all properties required
        If bold Then
            rng.Font.Bold = True
        End If
        If italics Then
            rng.Font.Italic = True
        End If
        ' Font size is always applied; bold and italic are only ever switched on, never off.
        rng.Font.Size = fontSize

        ' True centres the range and False aligns it left. Callers that need left-aligned text
        ' after passing True set it again once this returns.
        If HAlign = True Then
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignCenter
        Else
            rng.HorizontalAlignment = Microsoft.Office.Interop.Excel.XlHAlign.xlHAlignLeft
        End If

        rng.VerticalAlignment = Microsoft.Office.Interop.Excel.XlVAlign.xlVAlignCenter
        ' A Nothing value is written as an empty string.
        If val Is Nothing Then
            rng.Value = ""
        Else
            rng.Value = val
        End If

        If wrap = True Then
            rng.WrapText = True
        End If

        ' rgbColors is a comma-separated triple such as "155, 155, 155", and CInt accepts the
        ' spaces after the commas. An empty string skips both the fill and the border.
        If rgbColors <> "" Then
            Dim RGBColorArray() As String

            RGBColorArray = Split(rgbColors, ",")
            rng.Interior.Color = RGB(CInt(RGBColorArray(0)), CInt(RGBColorArray(1)), CInt(RGBColorArray(2)))

            ' A thin continuous border is drawn around the range; the second call draws it again
            ' with the automatic colour.
            rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexNone)
            rng.BorderAround(Microsoft.Office.Interop.Excel.XlLineStyle.xlContinuous, Microsoft.Office.Interop.Excel.XlBorderWeight.xlThin, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic, Microsoft.Office.Interop.Excel.XlColorIndex.xlColorIndexAutomatic)

        End If

        ' Drops this method's reference to the range object.
        rng = Nothing
    End Sub

    ''' <summary>
    ''' Loads all data for the selected course and division into the shared tables, derives the
    ''' extra columns and fields that generateXl reads, and then calls generateXl.
    ''' </summary>
    Private Sub generate()

        ' Read from the registration connection before any query, so it is set for both branches.
        schoolno = getParams("SCHOOLNO", conReg, Nothing)

        'select query based on input
        If CboDivision.SelectedValue <> -9999 Then


            ' Division branch. -9999 in the division combo selects the whole-course branch below
            ' instead. Only students whose TerminationStatus is False are included, ordered by
            ' CBSE registration number with missing numbers first, then by name.
            strQry = "SELECT Students.CBSERegNo,Students.AdmissionNo, Students.Name, Students.Gender, Students.AdmissionNoActual, Students.GMobileno, Students.GEmail,Students.GAnnualIncome" & vbCrLf &
                     "FROM (Courses INNER JOIN Students ON Courses.CourseID = Students.CourseID) INNER JOIN Divisions ON (Divisions.DivisionId = Students.DivisionId) AND (Courses.CourseId = Divisions.CourseId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Divisions.CourseID)" & vbCrLf &
                     "WHERE Courses.CourseID=" & CLng(cboCourse.SelectedValue) & " AND Divisions.DivisionID=" & CLng(CboDivision.SelectedValue) & "AND Students.TerminationStatus=False ORDER BY IIF(ISNULL(Students.CBSERegNo), '', Students.CBSERegNo),Students.Name"

            ' dt is the student list that every later table and sheet row is keyed to.
            dt = getDataTable(strQry, conSchool, Nothing)

            ' admnos becomes the comma-separated list of admission numbers used by the IN clauses
            ' below. For example, rows 101, 102 and 105 give "101,102,105", with no comma after
            ' the last one.
            admnos = ""
            If dt.Rows.Count > 0 Then
                For i As Integer = 0 To dt.Rows.Count - 1
                    If i <> dt.Rows.Count - 1 Then
                        admnos = admnos & CLng(dt.Rows(i)("AdmissionNo")) & ","
                    Else
                        admnos = admnos & CLng(dt.Rows(i)("AdmissionNo"))
                    End If
                Next

                ' Register details come from conReg, a different connection from the student and
                ' subject queries.
                strQry1 = "SELECT StudentRegister.AdmissionNo, StudentRegister.MotherName, StudentRegister.FatherName,StudentRegister.Caste, StudentRegister.Reservation,StudentRegister.DOB,StudentRegister.AdmissionDate, StudentRegister.UID FROM StudentRegister WHERE StudentRegister.AdmissionNo In (" & admnos & ")"
                dt2 = getDataTable(strQry1, conReg, Nothing)

                ' Subjects of the course's part gcnstPart1Id that have a SubjectCode, in SlOrder
                ' order. DISTINCT collapses the repeats that the join through Students would
                ' otherwise produce for every student.
                strQry2 = "SELECT DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USASubjectMaster.SubjectCode, USASubjectMaster.SubjectStatus, USACoursePart.CoursePartId, Courses.CourseID, Divisions.DivisionID, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder" & vbCrLf &
"FROM USASubjectMaster INNER JOIN ((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf &
"WHERE USASubjectMaster.SubjectCode Is Not Null AND USACoursePart.CoursePartId=" & getCoursePartId(conSchool, CLng(cboCourse.SelectedValue), gcnstPart1Id) & " AND Courses.CourseID=" & CLng(cboCourse.SelectedValue) & " AND Divisions.DivisionID=" & CLng(CboDivision.SelectedValue) & vbCrLf &
"ORDER BY USACourseSubject.SlOrder"

                dtsub = getDataTable(strQry2, conSchool, Nothing)

                ' Each student's own chosen subjects within this course; these feed column L.
                strQry3 = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectCode" & vbCrLf &
                          "FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId" & vbCrLf &
                          "WHERE USAStudentOptions.AdmissionNo In (" & admnos & ") AND USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)
                dtOption = getDataTable(strQry3, conSchool, Nothing)

                ' Father and mother incomes per admission number, combined into ANLINC below.
                strQry4 = "SELECT StudentParentDetails.FatherIncome, StudentParentDetails.AdmissionNo, StudentParentDetails.MotherIncome" & vbCrLf &
                          "FROM StudentParentDetails" & vbCrLf &
                          "WHERE StudentParentDetails.AdmissionNo In (" & admnos & ")"
                dtannual = getDataTable(strQry4, conSchool, Nothing)
            Else
                ' When no students match, a message is shown and the other tables keep their
                ' earlier contents; the empty dt then makes the check below skip the export.
                uMsgE("No Data For Specified Condition ")
            End If

        Else
            ' Whole-course branch: the same queries without the division filter.
            strQry = "SELECT Students.CBSERegNo, Students.AdmissionNo, Students.Name, Students.Gender, Students.AdmissionNoActual, Students.GMobileno, Students.GEmail, Students.GAnnualIncome" & vbCrLf &
                     "FROM (Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)" & vbCrLf &
                     "WHERE Courses.CourseID=" & CLng(cboCourse.SelectedValue) & " AND Students.TerminationStatus=False ORDER BY IIF(ISNULL(Students.CBSERegNo), '', Students.CBSERegNo),Students.Name"

            dt = getDataTable(strQry, conSchool, Nothing)

            If dt.Rows.Count > 0 Then
                admnos = ""

                For i As Integer = 0 To dt.Rows.Count - 1
                    If i <> dt.Rows.Count - 1 Then
                        admnos = admnos & CLng(dt.Rows(i)("AdmissionNo")) & ","
                    Else
                        admnos = admnos & CLng(dt.Rows(i)("AdmissionNo"))
                    End If
                Next

                strQry1 = "SELECT StudentRegister.AdmissionNo, StudentRegister.MotherName, StudentRegister.FatherName,StudentRegister.Caste, StudentRegister.Reservation,StudentRegister.DOB,StudentRegister.AdmissionDate, StudentRegister.UID FROM StudentRegister WHERE StudentRegister.AdmissionNo In (" & admnos & ")"
                dt2 = getDataTable(strQry1, conReg, Nothing)

                strQry2 = "SELECT DISTINCT USASubjectMaster.SubjectId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USASubjectMaster.SubjectCode, USASubjectMaster.SubjectStatus, USACoursePart.CoursePartId, Courses.CourseID, USACourseSubject.CourseSubjectId, USACourseSubject.SlOrder" & vbCrLf &
"FROM USASubjectMaster INNER JOIN ((((Courses INNER JOIN Divisions ON (Courses.CourseId = Divisions.CourseId) AND (Courses.CourseID = Divisions.CourseID)) INNER JOIN Students ON (Divisions.DivisionId = Students.DivisionId) AND (Divisions.DivisionID = Students.DivisionID) AND (Courses.CourseID = Students.CourseID)) INNER JOIN USACoursePart ON Courses.CourseId = USACoursePart.CourseId) INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) ON USASubjectMaster.SubjectId = USACourseSubject.SubjectId" & vbCrLf &
"WHERE USASubjectMaster.SubjectCode Is Not Null AND USACoursePart.CoursePartId=" & getCoursePartId(conSchool, CLng(cboCourse.SelectedValue), gcnstPart1Id) &
" AND Courses.CourseID=" & CLng(cboCourse.SelectedValue) & vbCrLf &
"ORDER BY USACourseSubject.SlOrder"

                dtsub = getDataTable(strQry2, conSchool, Nothing)

                strQry3 = "SELECT USAStudentOptions.AdmissionNo, USACoursePart.CourseId, USASubjectMaster.SubjectName, USASubjectMaster.ShortName, USAStudentOptions.CourseSubjectId, USASubjectMaster.SubjectId, USASubjectMaster.SubjectCode" & vbCrLf &
                          "FROM USASubjectMaster INNER JOIN ((USACoursePart INNER JOIN USACourseSubject ON USACoursePart.CoursePartId = USACourseSubject.CoursePartId) INNER JOIN USAStudentOptions ON USACourseSubject.CourseSubjectId = USAStudentOptions.CourseSubjectId) ON USASubjectMaster.SubjectId = USAStudentOptions.SubjectId" & vbCrLf &
                          "WHERE USAStudentOptions.AdmissionNo In (" & admnos & ") AND USACoursePart.CourseId=" & CLng(cboCourse.SelectedValue)
                dtOption = getDataTable(strQry3, conSchool, Nothing)

                strQry4 = "SELECT StudentParentDetails.FatherIncome, StudentParentDetails.AdmissionNo, StudentParentDetails.MotherIncome" & vbCrLf &
                          "FROM StudentParentDetails" & vbCrLf &
                          "WHERE StudentParentDetails.AdmissionNo In (" & admnos & ")"
                dtannual = getDataTable(strQry4, conSchool, Nothing)
            Else
                uMsgE("No Data For Specified Condition")
            End If

        End If

        ' Nothing below runs when the student query returned no rows.
        If dt.Rows.Count > 0 Then

            ' NAME1 is a text copy of Name and is what column E prints.
            dt.Columns.Add("NAME1")

            For i As Integer = 0 To dt.Rows.Count - 1
                test1 = dt.Rows(i)("Name").ToString
                dt.Rows(i)("NAME1") = test1
            Next

            ' Derived text columns read by generateXl. DOB1 and AdmissionDate1 are added but not
            ' filled here.
            dt2.Columns.Add("DOB1")
            dt2.Columns.Add("DOB2")
            dt2.Columns.Add("AdmissionDate1")
            dt2.Columns.Add("AdmissionDate2")
            dt2.Columns.Add("MNAME")
            dt2.Columns.Add("FNAME")

            For i As Integer = 0 To dt2.Rows.Count - 1
                ' MNAME and FNAME are string copies of the parent names, read by generateXl for
                ' columns F and G.
                test2 = dt2.Rows(i)("MotherName").ToString
                test3 = dt2.Rows(i)("FatherName").ToString

                dt2.Rows(i)("MNAME") = test2
                dt2.Rows(i)("FNAME") = test3
            Next

            For i As Integer = 0 To dt2.Rows.Count - 1
                ' Dates become eight-digit day-month-year strings, so a day or month below 10
                ' keeps its leading zero.
                dt2.Rows(i)("DOB2") = Format(dt2.Rows(i)("DOB"), "ddMMyyyy").ToString
                dt2.Rows(i)("AdmissionDate2") = Format(dt2.Rows(i)("AdmissionDate"), "ddMMyyyy").ToString
            Next

            ' Seven blank rows are appended so that Rows(0) to Rows(6) can be read without an
            ' index error even when fewer than seven subjects came back.
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            dtsub.Rows.Add()
            ' Row 0 fills sub1 and med1, and rows 2 to 6 fill sub3 to sub7. Row 1 is not read; the
            ' SUB2 column L is filled per student from dtOption instead.
            If uNullStr(dtsub.Rows(0)("SubjectCode")) <> "" Then
                sub1 = dtsub.Rows(0)("SubjectCode")
                med1 = "1"
            Else
                sub1 = ""
                med1 = ""
            End If
            If uNullStr(dtsub.Rows(2)("SubjectCode")) <> "" Then
                sub3 = dtsub.Rows(2)("SubjectCode")
                med3 = "1"
            Else
                sub3 = ""
                med3 = ""
            End If
            If uNullStr(dtsub.Rows(3)("SubjectCode")) <> "" Then
                sub4 = dtsub.Rows(3)("SubjectCode")
                med4 = "1"
            Else
                sub4 = ""
                med4 = ""
            End If
            If uNullStr(dtsub.Rows(4)("SubjectCode")) <> "" Then
                sub5 = dtsub.Rows(4)("SubjectCode")
                med5 = "1"
            Else
                sub5 = ""
                med5 = ""
            End If
            If uNullStr(dtsub.Rows(5)("SubjectCode")) <> "" Then
                sub6 = dtsub.Rows(5)("SubjectCode")
                med6 = "1"
            Else
                sub6 = ""
                med6 = ""
            End If
            If uNullStr(dtsub.Rows(6)("SubjectCode")) <> "" Then
                sub7 = dtsub.Rows(6)("SubjectCode")
                med7 = "1"
            Else
                sub7 = ""
                med7 = ""
            End If

            ' ANLINC holds the combined annual income for each admission number and is written to
            ' column Y.
            dtannual.Columns.Add("ANLINC")

            For i As Integer = 0 To dtannual.Rows.Count - 1

                ' When both incomes are present they are added, for example 120000 and 80000 give
                ' 200000. When only one is present, that one is used.
                If uNullStr(dtannual.Rows(i)("FatherIncome")) <> "" And uNullStr(dtannual.Rows(i)("MotherIncome")) <> "" Then
                    dtannual.Rows(i)("ANLINC") = dtannual.Rows(i)("FatherIncome") + dtannual.Rows(i)("MotherIncome")

                ElseIf uNullStr(dtannual.Rows(i)("FatherIncome")) = "" And uNullStr(dtannual.Rows(i)("MotherIncome")) <> "" Then
                    dtannual.Rows(i)("ANLINC") = dtannual.Rows(i)("MotherIncome")

                ElseIf uNullStr(dtannual.Rows(i)("FatherIncome")) <> "" And uNullStr(dtannual.Rows(i)("MotherIncome")) = "" Then
                    dtannual.Rows(i)("ANLINC") = dtannual.Rows(i)("FatherIncome")

                ElseIf uNullStr(dtannual.Rows(i)("FatherIncome")) = "" And uNullStr(dtannual.Rows(i)("MotherIncome")) = "" Then
                    ' When neither income is present, the student's GAnnualIncome from dt is used,
                    ' or 0 when no dt row matches. The inner loop assigns the same value on every
                    ' pass.
                    drD = dt.Select("AdmissionNo=" & dtannual.Rows(i)("AdmissionNo"))
                    For x As Integer = 0 To dt.Rows.Count - 1

                        If drD.Count > 0 Then
                            dtannual.Rows(i)("ANLINC") = drD(0)("GAnnualIncome")
                        Else
                            dtannual.Rows(i)("ANLINC") = 0
                        End If
                    Next
                Else
                    dtannual.Rows(i)("ANLINC") = 0
                End If
            Next

            ' The export runs only after all the shared tables and fields above are ready.
            generateXl()

        End If

    End Sub

    ''' <summary>
    ''' Fills the combos and sets the title icon. Errors are reported through errorTrap so they do
    ''' not stop the form from opening.
    ''' </summary>
    Private Sub frmGenerateStudentDetailsls_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Try
            initcombo()
            showTitleIcon(Me)
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnGenerate_Click(sender As Object, e As EventArgs) Handles btnGenerate.Click
        Try
            ' The wait cursor is restored in both the success and the error branch. Exceptions
            ' rethrown from generateXl end up in this handler.
            Cursor = Cursors.WaitCursor

            generate()

            Cursor = Cursors.Default
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
            Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' Reacts only when cboCourse has focus, so selection changes raised while its list is being
    ''' bound in code do not reload the divisions. The flags are refreshed before the division list
    ''' is rebuilt.
    ''' </summary>
    Private Sub cboCourse_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboCourse.SelectedIndexChanged
        Try
            If Not IsNothing(ActiveControl) Then
                If ActiveControl.Name = "cboCourse" Then
                    getConfirmCourse()
                    fillDivisions()
                End If
            End If
        Catch ex As Exception
            errorTrap(Err.Description, "Item")
        End Try
    End Sub

    Private Sub CboDivision_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CboDivision.SelectedIndexChanged


    End Sub

    Private Sub CboDivision_KeyDown(sender As Object, e As KeyEventArgs) Handles CboDivision.KeyDown
        ' Key value 13 is Enter; it moves focus from the division list to the Generate button.
        If e.KeyValue = 13 Then
            btnGenerate.Focus()
        End If
    End Sub

    Private Sub cboCourse_KeyDown(sender As Object, e As KeyEventArgs) Handles cboCourse.KeyDown
        ' Enter on the course list moves focus to the division list.
        If e.KeyValue = 13 Then
            CboDivision.Focus()
        End If
    End Sub
End Class
