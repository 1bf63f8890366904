' Saves one student's grid row of trial marks within the OleDb transaction the caller passes in,
' in two levels. saveTrialDetails builds the trial-level field set, updates or inserts a
' USATrialMarkEntryDet record, then hands the resolved detail id to saveToolDetails.
' saveToolDetails walks dtTools and builds one USAToolMarkEntryDet field set per tool. The shape
' of that set depends on the part and the entry method; the method upserts it and passes the
' resulting id on to saveCriteriaDetails. Every lookup and write takes tranObj, so all of them for
' the row run in the same transaction.
Imports System.Data.OleDb

Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

    ''' <summary>
    ''' Upserts the trial-level detail for the grid row at rowIndex, then cascades to the tool level
    ''' with whichever detail id it ends up using: the grid's stored id, one found in the database,
    ''' or a new one.
    ''' </summary>
    Private Sub saveTrialDetails(rowIndex As Integer, ByVal tranObj As OleDbTransaction)
        Dim trialEntryDetId As Integer
        Dim admNo As Long
        Dim str As String
        ' Reloaded through the same transaction before any writes for this row.
        dtCriteriaEntry = getCriteriaMarkDetails(tranObj)
        With dgvCriteriaMarkEntry
            trialEntryDetId = -1
            ht = New Hashtable
            ht.Add("TrialEntryId", trialEntryId)
            ' Mark, percentage and grade sit in the three columns after colIndex; with colIndex =
            ' 5 they are read from columns 6, 7 and 8.
            ht.Add("AdmissionNo", .Rows(rowIndex).Cells(cxAdmissionNo).Value)
            ht.Add("Mark", .Rows(rowIndex).Cells(colIndex + 1).Value)
            ht.Add("MarkInPer", .Rows(rowIndex).Cells(colIndex + 2).Value)
            ht.Add("GradeId", .Rows(rowIndex).Cells(colIndex + 3).Value)
            ht.Add("Attendance", strSQL("P"))
            If cboPart.Tag = gcnstPart1Id Then
                ht.Add("Description", DBNull.Value)
            Else
                admNo = .Rows(rowIndex).Cells(cxAdmissionNo).Value
                If htdesList.ContainsKey(admNo) Then
                    ht.Add("Description", strSQL(htdesList(admNo)))
                Else
                    ht.Add("Description", DBNull.Value)
                End If
            End If

            ' A stored id of -1 means the grid does not know the record. The database is then
            ' searched by trial and admission number before a new row is created, so a repeated
            ' save does not insert a second detail for the same student.
            If .Rows(rowIndex).Cells(cxTrialEntryDetId).Value = -1 Then
                str = "Select USATrialMarkEntryDet.TrialEntryDetId From USATrialMarkEntry INNER Join USATrialMarkEntryDet On USATrialMarkEntry.TrialEntryId = USATrialMarkEntryDet.TrialEntryId " & _
                            " Where (((USATrialMarkEntry.CourseSubjectTrialId) =" & courseSubjectTrialId & ") And ((USATrialMarkEntryDet.AdmissionNo) =" & .Rows(rowIndex).Cells(cxAdmissionNo).Value & " )) "

                dt = getDataTable(str, conSchool, tranObj)

                ' When a match is found, its id is used both as the update condition and as the
                ' parent id for the tool details.
                If dt.Rows.Count > 0 Then
                    saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & dt.Rows(0).Item("TrialEntryDetId"), conSchool, tranObj)
                    saveToolDetails(rowIndex, dt.Rows(0).Item("TrialEntryDetId"), tranObj)
                Else
                    ' The new id is added to the field set and no condition is passed, so this
                    ' call writes a fresh record under that id.
                    trialEntryDetId = getNewId("TrialEntryDetId", "USATrialMarkEntryDet", conSchool, tranObj)
                    ht.Add("TrialEntryDetId", trialEntryDetId)
                    saveRecords("USATrialMarkEntryDet", ht, "", conSchool, tranObj)
                    saveToolDetails(rowIndex, trialEntryDetId, tranObj)
                End If
            Else
                ' The grid already holds the detail id, so that id drives both the update and the
                ' tool-level save.
                saveRecords("USATrialMarkEntryDet", ht, "TrialEntryDetId=" & .Rows(rowIndex).Cells(cxTrialEntryDetId).Value, conSchool, tranObj)
                saveToolDetails(rowIndex, .Rows(rowIndex).Cells(cxTrialEntryDetId).Value, tranObj)
            End If
        End With
    End Sub
    Private Sub saveToolDetails(rowIndex As Integer, trialEntrysDetId As Long, ByVal tranObj As OleDbTransaction)
        Dim toolEntryDetId, colIndex As Integer
        Dim str As String
        Dim dr, drNew As DataRow()
        Dim cell As New DataGridViewComboBoxCell

        With dgvCriteriaMarkEntry
            toolEntryDetId = -1

            If cboPart.Tag = gcnstPart1Id Then
                'For Part I
                For tlIndex = 0 To dtTools.Rows.Count - 2

                    ' A criteria row for this tool whose CourseSubjectToolCriteriaId is -1
                    ' supplies the tool's grid column. Without one, the tool's own ColIndex from
                    ' dtTools is used.
                    drNew = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(tlIndex)("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                    If drNew.Count > 0 Then
                        colIndex = drNew(0)("ColIndex")
                    Else
                        colIndex = dtTools.Rows(tlIndex)("ColIndex")
                    End If

                    ht = New Hashtable
                    ht.Add("TrialEntryDetId", trialEntrysDetId)
                    ' Row 0 of the grid carries the CourseSubjectTrialToolId for each column,
                    ' while rowIndex carries the student's values.
                    ht.Add("CourseSubjectTrialToolId", .Rows(0).Cells(colIndex).Value)
                    ht.Add("Mark", .Rows(rowIndex).Cells(colIndex).Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ht.Add("GradeId", DBNull.Value)
                    ht.Add("Description", DBNull.Value)
                    ' Existing tool details are looked up first in the cached dtToolEntry. The
                    ' database query below is the fallback, for records not in that cache, such as
                    ' a trial detail created earlier in this same save.
                    dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " And CourseSubjectTrialToolId=" & .Rows(0).Cells(colIndex).Value)

                    If dr.Count > 0 Then
                        toolEntryDetId = dr(0)("ToolEntryDetId")
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        str = "Select USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet " &
                                "Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & .Rows(0).Cells(colIndex).Value & ")) "
                        dt = getDataTable(str, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            toolEntryDetId = dt.Rows(0).Item("ToolEntryDetId")
                            saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0).Item("ToolEntryDetId"), conSchool, tranObj)
                        Else
                            ' No record exists for this trial detail and tool, so a new id is
                            ' taken and included in the field set with an empty condition.
                            toolEntryDetId = getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj)
                            ht.Add("ToolEntryDetId", toolEntryDetId)
                            saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                    ' Every path above assigns toolEntryDetId, so the criteria are always saved
                    ' under the record just written for this tool.
                    saveCriteriaDetails(rowIndex, toolEntryDetId, .Rows(0).Cells(colIndex).Value, tranObj)
                Next

            ElseIf entryMethod = "M" Then

                ' Marks method: a tool at column 10 stores its mark from column 10 and its grade
                ' from column 11, with the tool id read from row 0, column 10.
                For tlIndex = 0 To dtTools.Rows.Count - 1

                    drNew = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(tlIndex)("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                    If drNew.Count > 0 Then
                        colIndex = drNew(0)("ColIndex")
                    Else
                        colIndex = dtTools.Rows(tlIndex)("ColIndex")
                    End If

                    ht = New Hashtable
                    ht.Add("TrialEntryDetId", trialEntrysDetId)
                    ht.Add("CourseSubjectTrialToolId", .Rows(0).Cells(colIndex).Value)
                    ht.Add("Mark", .Rows(rowIndex).Cells(colIndex).Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ' The grade is taken from the column right after the mark.
                    ht.Add("GradeId", .Rows(rowIndex).Cells(colIndex + 1).Value)
                    ht.Add("Description", DBNull.Value)
                    dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " And CourseSubjectTrialToolId=" & .Rows(0).Cells(colIndex).Value)

                    If dr.Count > 0 Then
                        toolEntryDetId = dr(0)("ToolEntryDetId")
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        str = "Select USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet " &
                                "Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & .Rows(0).Cells(colIndex).Value & ")) "
                        dt = getDataTable(str, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            toolEntryDetId = dt.Rows(0).Item("ToolEntryDetId")
                            saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0).Item("ToolEntryDetId"), conSchool, tranObj)
                        Else
                            toolEntryDetId = getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj)
                            ht.Add("ToolEntryDetId", toolEntryDetId)
                            saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If
                    saveCriteriaDetails(rowIndex, toolEntryDetId, .Rows(0).Cells(colIndex).Value, tranObj)
                Next
            Else

                '-----Grades method except part-1
                For tlIndex = 0 To dtTools.Rows.Count - 1

                    ht = New Hashtable 'Now we have part-2/3 so for comp and grade tools
                    ' Grades method: the grade comes from the column after the criteria-row column
                    ' when such a row exists, otherwise from the tool's own column.
                    drNew = dtCriterias.Select("CourseSubjectTrialToolId=" & dtTools.Rows(tlIndex)("CourseSubjectTrialToolId") & " And CourseSubjectToolCriteriaId=" & -1)
                    If drNew.Count > 0 Then
                        colIndex = drNew(0)("ColIndex")
                        ' A value of -99999 marks N/A and is stored as DBNull instead of a grade
                        ' id.
                        If .Rows(rowIndex).Cells(colIndex + 1).Value <> -99999 Then  ' N/A
                            ht.Add("GradeId", .Rows(rowIndex).Cells(colIndex + 1).Value)
                        Else
                            ht.Add("GradeId", DBNull.Value)
                        End If
                    Else
                        colIndex = dtTools.Rows(tlIndex)("ColIndex")
                        ' The cell is read as a combo-box cell; its Value is compared against the
                        ' N/A value just like the branch above.
                        cell = .Rows(rowIndex).Cells(colIndex)
                        If cell.Value <> -99999 Then  ' N/A

                            ht.Add("GradeId", cell.Value)
                        Else
                            ht.Add("GradeId", DBNull.Value)
                        End If
                    End If
                    ht.Add("TrialEntryDetId", trialEntrysDetId)
                    ht.Add("CourseSubjectTrialToolId", .Rows(0).Cells(colIndex).Value)
                    ' Only the grade is kept in this method; mark, percentage and description are
                    ' cleared.
                    ht.Add("Mark", DBNull.Value)
                    ht.Add("MarkInPer", DBNull.Value)
                    ht.Add("Description", DBNull.Value)
                    dr = dtToolEntry.Select("TrialEntryDetId=" & trialEntrysDetId & " And CourseSubjectTrialToolId=" & .Rows(0).Cells(colIndex).Value)
                    If dr.Count > 0 Then
                        toolEntryDetId = dr(0)("ToolEntryDetId")
                        saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dr(0)("ToolEntryDetId"), conSchool, tranObj)
                    Else
                        str = "Select USAToolMarkEntryDet.ToolEntryDetId From USAToolMarkEntryDet " &
                                "Where (((USAToolMarkEntryDet.TrialEntryDetId) =" & trialEntrysDetId & ") And ((USAToolMarkEntryDet.CourseSubjectTrialToolId) =" & .Rows(0).Cells(colIndex).Value & ")) "
                        dt = getDataTable(str, conSchool, tranObj)

                        If dt.Rows.Count > 0 Then
                            toolEntryDetId = dt.Rows(0).Item("ToolEntryDetId")
                            saveRecords("USAToolMarkEntryDet", ht, "ToolEntryDetId=" & dt.Rows(0).Item("ToolEntryDetId"), conSchool, tranObj)
                        Else
                            toolEntryDetId = getNewId("ToolEntryDetId", "USAToolMarkEntryDet", conSchool, tranObj)
                            ht.Add("ToolEntryDetId", toolEntryDetId)
                            saveRecords("USAToolMarkEntryDet", ht, "", conSchool, tranObj)
                        End If
                    End If

                    ' The tool id passed on is again read from row 0 of the resolved column,
                    ' matching the id stored in the tool record.
                    saveCriteriaDetails(rowIndex, toolEntryDetId, .Rows(0).Cells(colIndex).Value, tranObj)

                Next
            End If
        End With

    End Sub
End Class
