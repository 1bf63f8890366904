' Builds the term promotion report grid for one division and term from the form's filters. It
' first lays out columns from the subject-assessment list, then fills one row per student. The
' header pass records column positions in sorted lists: hashTable maps each assessment to its
' column, and hashTableTerm maps each subject, plus key 9999 for the overall block, to its term
' column. The row pass then writes each student's marks and grades into those positions. The same
' positions are used to write overall totals back into dtRpt, which later code reads. strCol,
' colnoforpaint, strMax, PrevSub and the hash lists are form-level state that FillTermSection also
' reads or changes between the two passes.
Imports System.Data.OleDb

Partial Public Class frmTermPromotionRpt
    Inherits Form

    ''' <summary>
    ''' Runs in two strict phases. Headers and widths are built first, and rows second, because the
    ''' row pass finds its cells only through the column indexes stored by the header pass. If the
    ''' subject-assessment list is empty, it resets the grid, shows a message and returns before any
    ''' rows are added.
    ''' </summary>
    Private Sub FillGrid()
        hashTableSubTotal.Clear()
        Dim StrSQLQuery As String
        Dim strPrevSub As String = ""
        Dim StrACondition As String = " 1 = 1"
        Dim strabsentchar As String
        If Me.chkAdmission.Checked = True Then
            StrAdmissionNo = "YES"
        Else
            StrAdmissionNo = "NO"
        End If

        ' Stores the same admission-number choice as StrAdmissionNo, but as 1 or 0 instead of
        ' "YES" or "NO".
        ChkAdmissionNo = IIf(Me.chkAdmission.Checked = True, 1, 0)
        setPromotionSetting()
        '-------------------Check Subject Wise--------------------
        If subjectWisePromotionMethod = True Then
            StrGrade = "B"
        Else
            StrGrade = "T"
        End If
        StrDivision = Me.CboDivison.Text
        StrCourse = Me.cboCourse.Text
        StrTerm = Me.cboTerm.Text

        ' A SelectedValue of -9999 means all subjects. Every later subject filter and the Over All
        ' columns branch on this same value.
        If Me.cboSubject.SelectedValue <> -9999 Then
            StrSubject = Me.cboSubject.Text
            ' Seeds PrevSub with the chosen subject's name, which the header loop's subject-change
            ' test compares against.
            PrevSub = StrSubject 'CSLD532
        Else
            StrSubject = "All"
        End If

        ' The checkbox column is inserted at index 0, so every header and width added below starts
        ' at index 1. This is why ColumnWidth carries one more entry than HeaderList.
        Me.dgvTrialMarkEntryRpt.Columns.Clear()
        Dim colchk As New DataGridViewCheckBoxColumn
        Me.dgvTrialMarkEntryRpt.Columns.Insert(0, colchk)
        colchk.HeaderText = ""
        uDgdColumnAlign(Me.dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 0)
        Me.dgvTrialMarkEntryRpt.Columns(cxCheckBox).Visible = True

        Me.dt.Select()

        ' The absent marker is placed into both queries as the mark text for Attendance = 'A'. The
        ' row pass also compares marks against it to colour absent cells red.
        strabsentchar = getParams("USA_ABSENT_CHARACTER", conReg, Nothing)

        If cboSubject.SelectedValue <> -9999 Then
            StrACondition = StrACondition & " AND G.CourseSubjectId =" & Me.cboSubject.SelectedValue
        End If

        ' Students is left-joined to the grouped mark subquery, so a student with no qualifying
        ' marks still appears, with null mark fields. Mark becomes "mark (grade)", but an empty
        ' StdMark becomes NULL. The sort uses AssessmentType DESC, so 'I' rows come before 'E'
        ' rows within each subject.
        StrSQLQuery = "Select newtt.ClassNo,newtt.AdmissionNo,newtt.AdmissionNoActual,newtt.Name,CourseSubjectId,SubjectName,ShortName,
                CourseSubjectAssessmentId,AssessmentShort,MaxMark,
                IIF(StdMark = '',NULL,StdMark + ' ('+ N_GradeName + ')') as Mark,
                N_GradeName,TermMaxMark,TermMark,TermMarkInPer,GradeName,P_GradeName,AssessmentOrder,InternalMark,InternalMaxMark,InternalMarkInPer,InternalGradeId,
                TerminalMaxMark,TerminalMarkInPer,TerminalGradeId,AssessmentType,L_GradeName,M_GradeName,G.SlOrder
                from Students newtt LEFT JOIN (
                Select D.ClassNo,D.AdmissionNo,D.AdmissionNoActual,D.Name,A.CourseSubjectId,H.SubjectName,H.ShortName, F.CourseSubjectAssessmentId,E.AssessmentShort,
                IIF(C.MaxMark is null,NULL,CStr(Cdbl(C.MaxMark))) AS MaxMark,
                IIF(C.Attendance is null,'', IIF(C.Attendance ='A','" & strabsentchar & "', IIF(C.Attendance ='','', CStr(Cdbl(C.Mark))))) AS StdMark,
                IIF(B.TermMaxMark is null ,'',CStr(Cdbl(B.TermMaxMark))) AS TermMaxMark,
                IIF(B.TermMark is null ,'',CStr(Cdbl(B.TermMark))) AS TermMark,
                IIF(B.TermMarkInPer is null ,'',CStr(Cdbl(B.TermMarkInPer))) AS TermMarkInPer,
                IIF(B.InternalMark is null ,'',CStr(Cdbl(B.InternalMark))) AS InternalMark,
                IIF(B.InternalMaxMark is null ,'',CStr(Cdbl(B.InternalMaxMark))) AS InternalMaxMark,
                IIF(B.InternalMarkInPer is null ,'',CStr(Cdbl(B.InternalMarkInPer))) AS InternalMarkInPer,
                IIF(B.InternalGradeId is null ,'',CStr(Cdbl(B.InternalGradeId))) AS InternalGradeId,
                IIF(B.TerminalMaxMark is null ,'',CStr(Cdbl(B.TerminalMaxMark))) AS TerminalMaxMark,
                IIF(B.TerminalMarkInPer is null ,'',CStr(Cdbl(B.TerminalMarkInPer))) AS TerminalMarkInPer,
                IIF(B.TerminalGradeId is null ,'',CStr(Cdbl(B.TerminalGradeId))) AS TerminalGradeId,
                IIF(J.GradeName is null ,'',CStr(J.GradeName)) AS GradeName,
                IIF(K.GradeName is null ,'',CStr(K.GradeName)) AS P_GradeName,
                IIF(L.GradeName is null ,'',CStr(L.GradeName)) AS L_GradeName,
                IIF(M.GradeName is null ,'',CStr(M.GradeName)) AS M_GradeName,
                IIF(N.GradeName is null ,'',CStr(N.GradeName)) AS N_GradeName,
                F.AssessmentOrder, E.AssessmentType,G.SlOrder
                FROM (USACoursePart AS I INNER JOIN (USACourseSubject AS G
                INNER JOIN USASubjectMaster AS H ON G.SubjectId = H.SubjectID) ON I.CoursePartId = G.CoursePartId)
                INNER JOIN ((USAAssessmentMaster AS E
                INNER JOIN ((USACourseFinalAssessment AS C LEFT JOIN USAGradeMaster AS N ON C.AssessmentGradeId = N.GradeId)
                INNER JOIN ((Students AS D
                INNER JOIN USACourseFinalOverAll AS A ON D.AdmissionNo = A.AdmissionNo)
                INNER JOIN USACourseSubjectAssessment AS F ON A.CourseSubjectId = F.CourseSubjectId) ON C.AssessmentId = F.AssessmentId) ON E.AssessmentId = C.AssessmentId)
                INNER JOIN ((((USACourseFinalTerm AS B
                LEFT JOIN USAGradeMaster AS J ON B.TermGradeId = J.GradeId)
                LEFT JOIN USAGradeMaster AS K ON B.PromotionGradeId = K.GradeId)
                LEFT JOIN USAGradeMaster AS L ON B.InternalGradeId = L.GradeId)
                LEFT JOIN USAGradeMaster AS M ON B.TerminalGradeId = M.GradeId) ON (B.FinalTermId = C.FinalTermId) AND (A.FinalId = B.FinalId)) ON G.CourseSubjectId = F.CourseSubjectId
                WHERE " & StrACondition & " AND F.ConsiderPromotion = 'Y' AND D.DivisionID = " & Me.CboDivison.SelectedValue & "
                AND B.TermId = " & Me.cboTerm.SelectedValue & " and I.PartId = " & gcnstPart1Id & "
                GROUP BY D.ClassNo,D.AdmissionNo,D.AdmissionNoActual,D.Name,A.CourseSubjectId,H.SubjectName,H.ShortName, F.CourseSubjectAssessmentId,E.AssessmentShort,C.MaxMark,C.Mark,B.TermMaxMark, B.TermMark,B.TermMarkInPer,B.InternalMark,B.InternalMaxMark,B.InternalMarkInPer,B.InternalGradeId,
                B.TerminalMaxMark,B.TerminalMarkInPer,B.TerminalGradeId,J.GradeName,K.GradeName,C.Attendance,F.AssessmentOrder, E.AssessmentType,L.GradeName,M.GradeName,N.GradeName,G.SlOrder
                ) YYY ON newtt.AdmissionNo = YYY.AdmissionNo where newtt.DivisionID =" & Me.CboDivison.SelectedValue & "
                ORDER BY newtt.ClassNo,newtt.Name,newtt.AdmissionNo,G.SlOrder,CourseSubjectId,AssessmentType DESC,AssessmentOrder"


        ' Adds four empty columns to the report table. The row pass fills them for every row of a
        ' student once that student's overall total is known.
        dtRpt = getDataTable(StrSQLQuery, conSchool, Nothing)
        dtRpt.Columns.Add("O_Total")
        dtRpt.Columns.Add("O_Perc")
        dtRpt.Columns.Add("O_Termgrade")
        dtRpt.Columns.Add("O_Promograde")

        ' Covers the six fixed student columns. The seven widths below include the checkbox
        ' column, and a width of 0 hides the admission id and both guardian columns.
        HeaderList.Clear()
        HeaderList.Add("Cl No.")
        HeaderList.Add("AdmissionId")
        HeaderList.Add("Admn No.")
        HeaderList.Add("Name")
        HeaderList.Add("Guadian Name")
        HeaderList.Add("Guadian MobNo")
        ColumnWidth.Clear()
        ColumnWidth.Add(50)
        ColumnWidth.Add(50)
        ColumnWidth.Add(0)
        If chkAdmission.Checked = True Then
            ColumnWidth.Add(70)
        Else
            ColumnWidth.Add(0)
        End If
        ColumnWidth.Add(300)
        ColumnWidth.Add(0)
        ColumnWidth.Add(0)
        ' strCol is the index of the next free grid column. The fixed block takes columns 0 to 6.
        strCol = 7

        Dim i As Integer = 0

        SubjectList.Clear()
        AssessmentList.Clear()
        hashTable = New SortedList
        hashTableSubj = New SortedList
        hashTableSubjId = New SortedList
        hashTableTerm = New SortedList
        ' The loop below assumes these rows are grouped by subject and, within a subject, by
        ' assessment type. A group is closed each time SubjectName or AssessmentType differs from
        ' the previous row.
        dtSubjAssessId = fillSubjectAssessment()
        dtTempSub = New DataTable

        If dtSubjAssessId.Rows.Count <> 0 Then

            dtTempSub = New DataTable
            ' Builds a distinct list of subjects. When all subjects are chosen, a row with id 9999
            ' is added, the same key used later for the Over All columns.
            dtTempSub = dtSubjAssessId.DefaultView.ToTable(True, "CourseSubjectId", "SubjectName")
            If cboSubject.SelectedValue = -9999 Then
                dtTempSub.Rows.Add()
                dtTempSub.Rows(dtTempSub.Rows.Count - 1)("CourseSubjectId") = 9999
                dtTempSub.Rows(dtTempSub.Rows.Count - 1)("SubjectName") = "Over All"
            End If

            ' The upper bound is Rows.Count, not Count - 1. The extra pass, with j equal to Count,
            ' reads no row of its own and only closes the last subject group.
            For j As Integer = 0 To dtSubjAssessId.Rows.Count


                If j = 0 Then
                    ' Seeds the previous assessment type from the first row, so the first row
                    ' never counts as a type change.
                    strPrevSub = dtSubjAssessId.Rows(j)("AssessmentType")
                End If

                ' Closing pass: the last group's trailing columns and term section are added here,
                ' because no following row exists to trigger them.
                If j = dtSubjAssessId.Rows.Count Then

                    If chkConsolidated.Checked = True Then
                        FillTermSection(PrevCourseSubjectId, i)
                        i = 0
                    Else
                        ' An external ('E') group ends with only % and Gr. Any other type also
                        ' gets a Total column before them.
                        If strPrevSub = "E" Then
                            HeaderList.Add("%")
                            HeaderList.Add("Gr.")
                            ColumnWidth.Add(40)
                            ColumnWidth.Add(40)
                            strCol += 2
                            colnoforpaint += 2
                        Else
                            ' Takes the total's maximum from row j - 1, the last assessment of the
                            ' group being closed. In the closing pass, row j does not exist.
                            HeaderList.Add("Total (" & dtSubjAssessId.Rows(j - 1)("InternalMaxMark") & ")")

                            ColumnWidth.Add(50)


                            HeaderList.Add("%")
                            HeaderList.Add("Gr.")
                            ColumnWidth.Add(40)
                            ColumnWidth.Add(40)
                            strCol += 3
                            colnoforpaint += 3
                        End If

                        ' Passes the last subject's id and its summed maximum i. strMax keeps that
                        ' sum before i is reset.
                        FillTermSection(PrevCourseSubjectId, i)
                        strMax = i
                        i = 0
                    End If
                Else


                    ' In consolidated mode no per-assessment headers are added and strCol is not
                    ' advanced, so every assessment of the run maps to the same column index.
                    If chkConsolidated.Checked = True Then

                        StrCheck = "Yes"
                        ' On a change of subject name, the term section is added with the current
                        ' row's subject id and the maximum summed so far. The sum then restarts at
                        ' 0.
                        If j <> 0 And PrevSub <> dtSubjAssessId.Rows(j)("SubjectName") Then
                            FillTermSection(dtSubjAssessId.Rows(j)("CourseSubjectId"), i)

                            strMax = i
                            i = 0
                        End If


                        ' SortedList.Add throws if a CourseSubjectAssessmentId repeats, so each
                        ' assessment id must appear only once in the list.
                        hashTable.Add(dtSubjAssessId.Rows(j)("CourseSubjectAssessmentId"), strCol)
                        AssessmentList.Add(dtSubjAssessId.Rows(j)("AssessmentShort") & " (Max." & dtSubjAssessId.Rows(j)("MaxMark") & ")")

                        ' i sums MaxMark over the subject's assessments. For example, 10 + 10 + 80
                        ' gives 100 before the next subject starts.
                        i = i + dtSubjAssessId.Rows(j)("MaxMark")
                        PrevCourseSubjectId = dtSubjAssessId.Rows(j)("CourseSubjectId")
                        PrevSub = dtSubjAssessId.Rows(j)("SubjectName")
                    Else

                        StrCheck = "NO"

                        If j <> 0 And (PrevSub <> dtSubjAssessId.Rows(j)("SubjectName") Or strPrevSub <> dtSubjAssessId.Rows(j)("AssessmentType")) Then

                            If strPrevSub = "E" Then
                                HeaderList.Add("%")
                                HeaderList.Add("Gr.")
                                ColumnWidth.Add(40)
                                ColumnWidth.Add(40)
                                strCol += 2
                                colnoforpaint += 2
                            Else
                                HeaderList.Add("Total (" & dtSubjAssessId.Rows(j - 1)("InternalMaxMark") & ")")

                                ColumnWidth.Add(50)


                                HeaderList.Add("%")
                                HeaderList.Add("Gr.")
                                ColumnWidth.Add(40)
                                ColumnWidth.Add(40)
                                strCol += 3
                                colnoforpaint += 3
                            End If
                        End If


                        ' Runs after the group-closing block, so the previous subject's Total, %
                        ' and Gr. columns already sit before the term section added here.
                        If j <> 0 And PrevSub <> dtSubjAssessId.Rows(j)("SubjectName") Then
                            FillTermSection(dtSubjAssessId.Rows(j)("CourseSubjectId"), i)

                            strMax = i
                            i = 0
                        End If
                        ' Each assessment gets its own 75-pixel column. Its index is recorded
                        ' before strCol moves on.
                        hashTable.Add(dtSubjAssessId.Rows(j)("CourseSubjectAssessmentId"), strCol)
                        AssessmentList.Add(dtSubjAssessId.Rows(j)("AssessmentShort"))
                        HeaderList.Add(dtSubjAssessId.Rows(j)("AssessmentShort") & " (Max." & dtSubjAssessId.Rows(j)("MaxMark") & ")")
                        ColumnWidth.Add(75)
                        i = i + dtSubjAssessId.Rows(j)("MaxMark")
                        strCol += 1
                        colnoforpaint += 1
                        PrevCourseSubjectId = dtSubjAssessId.Rows(j)("CourseSubjectId")
                        PrevSub = dtSubjAssessId.Rows(j)("SubjectName")
                        strPrevSub = dtSubjAssessId.Rows(j)("AssessmentType")
                    End If
                End If
            Next
        Else
            ShowHeaders = False
            InitGrid()
            refreshGrid()
            dtRpt.Clear()
            uMsgE("No Data For Specified Condition")
            Exit Sub

        End If


        If cboSubject.SelectedValue <> -9999 Then
            ' Widths are rebuilt for a single subject, while HeaderList is kept. strColsNotReq
            ' sums the pixels of the fixed columns plus a constant 22, and strstcol ends at 7, the
            ' number of fixed columns. Example: with admission numbers shown, the fixed pixels are
            ' 22 + 100 + 50 + 250 = 422.
            Dim strColsNotReq As Integer = 22
            Dim strstcol As Integer = 3 'add total perc bec al other header

            Dim TotColArr As Integer = ColumnWidth.Count


            ColumnWidth.Clear()
            ColumnWidth.Add(50)
            ColumnWidth.Add(50)
            ColumnWidth.Add(0)
            strColsNotReq = strColsNotReq + 100

            If chkAdmission.Checked = True Then
                ColumnWidth.Add(50)
                strColsNotReq = strColsNotReq + 50
            Else
                ColumnWidth.Add(0)
            End If

            strstcol = strstcol + 1
            ColumnWidth.Add(250)
            ColumnWidth.Add(0)
            ColumnWidth.Add(0)
            strColsNotReq = strColsNotReq + 250
            strstcol = strstcol + 3

            ' The remaining grid width is split evenly. Example: a grid width of 1000 with 12
            ' columns gives (1000 - 422) / (12 - 7) = 115.6 pixels for each of the 5 columns.
            If chkConsolidated.Checked = True Then

                For k = strstcol To TotColArr - 1

                    ColumnWidth.Add((dgvTrialMarkEntryRpt.Width - strColsNotReq) / (TotColArr - strstcol))

                Next
            Else
                For k = strstcol To TotColArr - 1

                    ColumnWidth.Add(70)

                Next
            End If

        Else


            ' Only for all subjects: the Over All block of Total and Perc. is followed by one or
            ' two grade columns. Key 9999 points to its Total column.
            HeaderList.Add("Total")
            HeaderList.Add("Perc.")
            ColumnWidth.Add(50)
            ColumnWidth.Add(50)
            hashTableTerm.Add(9999, strCol)

            strCol = strCol + 2
            ' This assignment resets the running count to 2 rather than adding to it. It then
            ' counts only the Over All block, which is stored under key 9999 in hashTableSubjId.
            colnoforpaint = 2
            If StrGrade = "P" Then

                HeaderList.Add("Promotion Grade")
                ColumnWidth.Add(70)
                strCol = strCol + 1
                colnoforpaint = colnoforpaint + 1

            ElseIf StrGrade = "T" Then
                HeaderList.Add("Term Grade")
                ColumnWidth.Add(50)
                strCol = strCol + 1
                colnoforpaint = colnoforpaint + 1
            ElseIf StrGrade = "B" Then

                HeaderList.Add("Term Grade")
                HeaderList.Add("Promotion Grade")
                ColumnWidth.Add(50)
                ColumnWidth.Add(70)
                strCol = strCol + 2
                colnoforpaint = colnoforpaint + 2


            End If


            hashTableSubj.Add(9999, "Over All")
            hashTableSubjId.Add(9999, colnoforpaint)
            ' Reset to 0 after being stored, so the next call starts counting columns from zero.
            colnoforpaint = 0
        End If



        ' HeaderList and ColumnWidth must line up by position after the checkbox offset. The loop
        ' below reads arrWidth(col) for every col below strCol.
        Dim arrHead As String() = HeaderList.ToArray
        Dim arrWidth As Double() = ColumnWidth.ToArray

        uDgdfillHeader(dgvTrialMarkEntryRpt, arrHead)
        uDgdSetColumnWidthAuto(dgvTrialMarkEntryRpt, arrWidth)

        uDgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 3)
        uDgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleLeft, 4)
        uDgdColumnAlign(dgvTrialMarkEntryRpt, DataGridViewContentAlignment.MiddleCenter, 1)

        dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.EnableResizing


        ' Every built column is made read-only and unsortable. Columns after 4 are centred.
        For col As Integer = 0 To strCol - 1
            dgvTrialMarkEntryRpt.Columns(col).SortMode = DataGridViewColumnSortMode.NotSortable
            dgvTrialMarkEntryRpt.Columns(col).Width = Math.Max(arrWidth(col), dgvTrialMarkEntryRpt.Columns(col).MinimumWidth) ' Mono refuses a width under the minimum; .NET takes the minimum

            dgvTrialMarkEntryRpt.Columns(col).ReadOnly = True

            If col > 4 Then dgvTrialMarkEntryRpt.Columns(col).DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Next col

        ' Only the checkbox column is editable. Class number, admission number and name are frozen
        ' so they stay visible while scrolling sideways.
        dgvTrialMarkEntryRpt.Columns(cxCheckBox).ReadOnly = False
        dgvTrialMarkEntryRpt.Columns(cxClassNo).Frozen = True
        dgvTrialMarkEntryRpt.Columns(cxAdmissionNo).Frozen = True
        dgvTrialMarkEntryRpt.Columns(cxName).Frozen = True
        ''------------Set Header Allignment to bottom center-------------------------
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Font = New Font(DefaultFont, FontStyle.Bold)
        dgvTrialMarkEntryRpt.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        ' The header height is fixed at 60, and the top third (20 pixels) of the display rectangle
        ' is repainted. Header text is then aligned to the bottom, which leaves the upper part of
        ' each header free.
        dgvTrialMarkEntryRpt.ColumnHeadersHeight = 60
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        Dim r1 As Rectangle = dgvTrialMarkEntryRpt.DisplayRectangle
        r1.Height = dgvTrialMarkEntryRpt.ColumnHeadersHeight / 3
        dgvTrialMarkEntryRpt.Invalidate(r1)
        dgvTrialMarkEntryRpt.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.BottomCenter

        dgvTrialMarkEntryRpt.Rows.Clear()

        ' This query lists the students whose rows are added to the grid, ordered by class number.
        ' GROUP BY collapses duplicate student rows.
        StrSQLQuery = "Select D.ClassNo,D.AdmissionNo,D.AdmissionNoActual,D.Name,D.GName, D.GMobileno
                FROM Students D 
                WHERE D.DivisionID = " & CboDivison.SelectedValue & " 
                GROUP BY D.ClassNo,D.AdmissionNo,D.AdmissionNoActual,D.Name,D.GName, D.GMobileno ORDER BY D.ClassNo"

        dt = getDataTable(StrSQLQuery, conSchool, Nothing)

        Dim promogrades As String
        ' Looks up the grade of part 1 of the chosen course whose Minpercentage is 0. A student's
        ' promotion grade becomes this value when any subject reports it.
        promogrades = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage =0", Nothing, Nothing)

        ' Grid indexes grid rows, while i indexes dt rows. Both header-loop branches reset i to 0,
        ' so it starts at the first student and advances only when a row is added.
        For Grid = 0 To dt.Rows.Count - 1 'getting nuber of students
            If IsDBNull(dt.Rows(i)("AdmissionNo")) = False Then
                dgvTrialMarkEntryRpt.Rows.Add()
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxClassNo).Value = dt.Rows(i)("ClassNo")
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxAdmissionNoId).Value = dt.Rows(i)("AdmissionNo") 'ADMISSION NO
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxAdmissionNo).Value = dt.Rows(i)("AdmissionNoActual") 'ADMISSION NO
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxName).Value = dt.Rows(i)("Name") 'STUDENT NAME
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxGuardianName).Value = dt.Rows(i)("GName")
                dgvTrialMarkEntryRpt.Rows(Grid).Cells(cxGmobNo).Value = dt.Rows(i)("GMobileno")

                StrACondition = "1 = 1"
                If Me.cboSubject.SelectedValue <> -9999 Then
                    StrACondition = StrACondition & " AND A.CourseSubjectId =" & Me.cboSubject.SelectedValue
                End If

                ' Per-student version of the report query. Here Mark is the mark, five spaces, and
                ' the grade in brackets. An absent student's Mark is only the absent marker, with
                ' no grade appended.
                StrSQLQuery = "Select F.CourseSubjectAssessmentId,A.CourseSubjectId,A.AdmissionNo,                    
                        IIf(C.Attendance Is null,'', IIF(C.Attendance ='A','" & strabsentchar & "', IIF(C.Attendance ='','',  CStr(Cdbl(C.Mark))+'     ('+ O_GradeName+')' ))) AS Mark,  
                        IIF(C.AssessmentGradeId is null,'',O_GradeName) AS MarkGrade,
                        IIF(B.TermMark is null ,'',CStr(Cdbl(B.TermMark))) AS TermMark, 
                        IIF(B.TermMarkInPer is null ,'',CStr(Cdbl(B.TermMarkInPer))) AS TermMarkInPer, 
                        IIF(B.InternalMark is null ,'',CStr(Cdbl(B.InternalMark))) AS InternalMark, 
                        IIF(B.InternalMaxMark is null ,'',CStr(Cdbl(B.InternalMaxMark))) AS InternalMaxMark, 
                        IIF(B.InternalMarkInPer is null ,'',CStr(Cdbl(B.InternalMarkInPer))) AS InternalMarkInPer, 
                        IIF(B.InternalGradeId is null ,'',CStr(Cdbl(B.InternalGradeId))) AS InternalGradeId, 
                        IIF(B.TerminalMaxMark is null ,'',CStr(Cdbl(B.TerminalMaxMark))) AS TerminalMaxMark, 
                        IIF(B.TerminalMarkInPer is null ,'',CStr(Cdbl(B.TerminalMarkInPer))) AS TerminalMarkInPer, 
                        IIF(B.TerminalGradeId is null ,'',CStr(Cdbl(B.TerminalGradeId))) AS TerminalGradeId, 
                        IIF(J.GradeName is null ,'',CStr(J.GradeName)) AS GradeName, 
                        IIF(K.GradeName is null ,'',CStr(K.GradeName)) AS P_GradeName,
                        IIF(L.GradeName is null ,'',CStr(L.GradeName)) AS L_GradeName,
                        IIF(M.GradeName is null ,'',CStr(M.GradeName)) AS M_GradeName,
                        IIF(O.GradeName is null ,'',CStr(O.GradeName)) AS O_GradeName,N.AssessmentType
                        FROM ((USACoursePart AS I 
                        INNER JOIN USACourseSubject AS G ON I.CoursePartId = G.CoursePartId) 
                        INNER JOIN (((USACourseFinalAssessment AS C  LEFT JOIN USAGradeMaster AS O ON C.AssessmentGradeId = O.GradeId)
                        INNER JOIN (USACourseFinalOverAll AS A 
                        INNER JOIN USACourseSubjectAssessment AS F ON A.CourseSubjectId = F.CourseSubjectId) ON C.AssessmentId = F.AssessmentId) 
                        INNER JOIN ((((USACourseFinalTerm AS B 
                        LEFT JOIN USAGradeMaster AS J ON B.TermGradeId = J.GradeId) 
                        LEFT JOIN USAGradeMaster AS K ON B.PromotionGradeId = K.GradeId)
                        LEFT JOIN USAGradeMaster AS L ON B.InternalGradeId = L.GradeId) 
                        LEFT JOIN USAGradeMaster AS M ON B.TerminalGradeId = M.GradeId) ON (B.FinalTermId = C.FinalTermId) AND (A.FinalId = B.FinalId)) ON G.CourseSubjectId = F.CourseSubjectId) 
                        INNER JOIN USAAssessmentMaster As N ON C.AssessmentId = N.AssessmentId
                        WHERE " & StrACondition & "  AND F.ConsiderPromotion = 'Y'  AND A.AdmissionNo = " & dt.Rows(i)("AdmissionNo") & " AND B.TermId = " & Me.cboTerm.SelectedValue & " AND I.PartId = " & gcnstPart1Id & "
                        GROUP BY F.CourseSubjectAssessmentId,A.CourseSubjectId,A.AdmissionNo,C.Mark,B.TermMark,B.TermMarkInPer,B.InternalMark,B.InternalMaxMark,B.InternalMarkInPer,B.InternalGradeId,
                        B.TerminalMaxMark,B.TerminalMarkInPer,B.TerminalGradeId,J.GradeName,C.AssessmentGradeId,O.GradeName,K.GradeName,C.Attendance ,F.AssessmentOrder,L.GradeName,M.GradeName,N.AssessmentType
                        ORDER BY A.CourseSubjectId,F.AssessmentOrder"

                Dim dtData As DataTable
                dtData = getDataTable(StrSQLQuery, conSchool, Nothing)
                dtData.Select()
                Dim j As Integer = 0

                Dim TotalMarks As Double = 0

                Dim TotalPerc As Double = 0
                Dim TermGrade As String = ""
                Dim PromoGrade As String = ""
                Dim InternalPromoGradeFullFill As Boolean = False
                ' Every mark row writes its assessment cell and rewrites its subject's term cells.
                ' With several assessments in one subject, the term cells get the same values each
                ' time.
                While j <= dtData.Rows.Count - 1


                    Dim strassess, strassessTerminal As DataRow()
                    If chkConsolidated.Checked = False Then
                        ' These row sets count the internal and external assessments of the
                        ' current row's subject. The counts drive the column offsets below.
                        strassess = dtData.Select("AssessmentType='I' AND CourseSubjectId=" & dtData.Rows(j)("CourseSubjectId"))
                        strassessTerminal = dtData.Select("AssessmentType='E' AND CourseSubjectId=" & dtData.Rows(j)("CourseSubjectId"))
                        Dim tempPromoCol As Integer = hashTableTerm(dtData.Rows(j)("CourseSubjectId")) 'CSLD410

                        ' Example from the Math layout above, with its term column at 15. External
                        ' rows exist, so tempPromoCol becomes 13, giving terminal % at 13 and the
                        ' grade at 14. Next, 1 external row is subtracted, giving 12. Internal
                        ' Gr., % and Total then go to 11, 10 and 9.
                        If strassessTerminal.Count > 0 Then
                            tempPromoCol = tempPromoCol - 2
                            If dtData.Rows(j)("Mark") = strabsentchar Then dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTable(dtData.Rows(j)("CourseSubjectAssessmentId"))).Style.ForeColor = Color.Red
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(tempPromoCol + 1).Value = dtData.Rows(j)("M_GradeName")
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(tempPromoCol).Value = dtData.Rows(j)("TerminalMarkInPer")

                        End If
                        If strassess.Count > 0 Then
                            ' Subtracting the number of external rows skips the external
                            ' assessment columns. Each has one column between the internal Gr. and
                            ' the terminal %.
                            tempPromoCol -= strassessTerminal.Count 'CSLD410
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(tempPromoCol - 1).Value = dtData.Rows(j)("L_GradeName")
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(tempPromoCol - 2).Value = dtData.Rows(j)("InternalMarkInPer")
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(tempPromoCol - 3).Value = dtData.Rows(j)("InternalMark")


                        End If
                        If dtData.Rows(j)("Mark") = strabsentchar Then dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTable(dtData.Rows(j)("CourseSubjectAssessmentId"))).Style.ForeColor = Color.Red

                    End If
                    ' Column positions come only from the maps built in the header pass. A mark
                    ' row whose assessment or subject is missing from hashTable or hashTableTerm
                    ' has no column of its own.
                    dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTable(dtData.Rows(j)("CourseSubjectAssessmentId"))).Value = dtData.Rows(j)("Mark")
                    dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId"))).Value = dtData.Rows(j)("TermMark")

                    ' Val reads only the leading number. "45     (B)" adds 45, and empty text or
                    ' text without leading digits adds 0.
                    TotalMarks = TotalMarks + Val(dtData.Rows(j)("Mark"))
                    dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 1).Value = dtData.Rows(j)("TermMarkInPer")
                    ' In the term block, +2 is the first grade column. In "B" mode, +3 holds
                    ' either the promotion grade or a second copy of the term grade, depending on
                    ' promotionMethod.
                    If StrGrade = "P" Then
                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 2).Value = dtData.Rows(j)("P_GradeName")
                        Dim Prpromoteletter As String = promogrades
                        ' One subject whose promotion grade equals the zero-band grade sets the
                        ' flag for the whole student. The flag is never cleared within the
                        ' student.
                        If dtData.Rows(j)("P_GradeName") = Prpromoteletter Then
                            InternalPromoGradeFullFill = True
                        End If
                    ElseIf StrGrade = "T" Then

                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 2).Value = dtData.Rows(j)("GradeName")

                    ElseIf StrGrade = "B" Then

                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 2).Value = dtData.Rows(j)("GradeName")
                        If promotionMethod = "Internal/Terminal" Then
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 3).Value = dtData.Rows(j)("P_GradeName")

                            Dim Prpromoteletter As String = promogrades
                            If dtData.Rows(j)("P_GradeName") = Prpromoteletter Then
                                InternalPromoGradeFullFill = True
                            End If
                        Else
                            dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(dtData.Rows(j)("CourseSubjectId")) + 3).Value = dtData.Rows(j)("GradeName")

                            ' Outside the "Internal/Terminal" method the term grade is tested
                            ' instead, so a subject term grade equal to the zero-band grade sets
                            ' the same flag.
                            If dtData.Rows(j)("GradeName") = promogrades Then
                                InternalPromoGradeFullFill = True
                            End If
                        End If
                    End If


                    j = j + 1
                End While

                ' Overall figures are written only for all subjects and a nonzero total. A student
                ' whose marks add to 0 gets blank Over All cells, and their dtRpt rows keep empty
                ' O_ fields.
                If cboSubject.SelectedValue = -9999 And TotalMarks <> 0 Then 'CSLD532
                    ' The total is turned into a percentage of Tot_MaxMark and then rounded by
                    ' ourRound. For example, 450 out of 600 gives 75.
                    TotalPerc = ourRound((TotalMarks / Tot_MaxMark) * 100)
                    dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999)).Value = TotalMarks
                    dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999) + 1).Value = TotalPerc

                    Dim GradeRow As DataRow()

                    ' The term grade is the band of part 1 whose minimum and maximum percentages
                    ' enclose TotalPerc. For 75, that is the band with Minpercentage <= 75 and
                    ' MaxPercentage >= 75.
                    TermGrade = getValue("USACoursePart A INNER JOIN USAGradeMaster B On A.Gradetypeid = B.Gradetypeid ", "GradeName", "courseid = " & cboCourse.SelectedValue & " And partid =1 And Minpercentage <= " & TotalPerc & " And MaxPercentage >= " & TotalPerc & "", Nothing, Nothing)

                    ' When the flag is set, the promotion grade is the zero-band grade, whatever
                    ' the overall percentage. Otherwise it equals the term grade.
                    If StrGrade = "P" Then
                        If InternalPromoGradeFullFill = True Then
                            PromoGrade = promogrades
                        Else
                            PromoGrade = TermGrade
                        End If
                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999) + 2).Value = PromoGrade
                    ElseIf StrGrade = "T" Then

                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999) + 2).Value = TermGrade
                    ElseIf StrGrade = "B" Then
                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999) + 2).Value = TermGrade
                        If InternalPromoGradeFullFill = True Then
                            PromoGrade = promogrades
                        Else
                            PromoGrade = TermGrade
                        End If
                        dgvTrialMarkEntryRpt.Rows(Grid).Cells(hashTableTerm(9999) + 3).Value = PromoGrade

                    End If
                    ' dtRpt has one row per student assessment, so every matching row gets the
                    ' same four overall values.
                    GradeRow = dtRpt.Select("AdmissionNo = " & dt.Rows(i)("AdmissionNo"))
                    For Each row As DataRow In GradeRow 'Finds out the Student.
                        row.SetField("O_Total", TotalMarks)
                        row.SetField("O_Perc", TotalPerc)
                        row.SetField("O_Termgrade", TermGrade)
                        row.SetField("O_Promograde", PromoGrade)
                    Next

                End If

                i = i + 1
            End If
        Next

        ' Set only after the rows are filled; the no-data path leaves it False.
        ShowHeaders = True
    End Sub
End Class
