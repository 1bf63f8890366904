' Copies into a new table, with the same schema, the rows of dtCriteriaMarkEntryNtDn that pass a
' chain of count lookups; which chain runs depends on which of each row's tool and criteria ids
' are null. getTrialCount, getToolCount and getCriteriaCount take no arguments: the loop sets the
' shared id fields before each call and then reads the result from dtTrialCount, dtToolCount or
' dtCriteriaCount. The id fields are reset to 0 after every row.
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.Reporting.WinForms
Partial Public Class frmMarkEntryMissingRpt
    Inherits Form

    ''' <summary>
    ''' Set only for rows that carry both a tool id and a criteria id, so after the loop it holds
    ''' the SubjectStatus of the last such row.
    ''' </summary>
    Dim optSubStatus As String
    ''' <summary>
    ''' Holds the row being copied and is cleared at the end of each iteration.
    ''' </summary>
    Dim drFinalMarkEntryCriteria As DataRow

    ''' <summary>
    ''' Value is 1 while the loop runs and 0 once it finishes. A row with a criteria id but no tool
    ''' id matches no branch and is left out of the result.
    ''' </summary>
    Private Function compareCriteriaDts()
        ' Clone copies the columns but no rows, so the ImportRow calls below add rows with the
        ' source schema to a table that starts empty.
        dtFinal = dtCriteriaMarkEntryNtDn.Clone
        Value = 1
        For i = 0 To dtCriteriaMarkEntryNtDn.Rows.Count - 1
            divId = 0
            ' For a trial-only row, the row is kept only when the trial lookup returns no rows.
            If (IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")) And IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectToolCriteriaId"))) Then
                divId = dtCriteriaMarkEntryNtDn.Rows(i).Item("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialId")
                getTrialCount()
                If dtTrialCount.Rows.Count = 0 Then
                    drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                    dtFinal.ImportRow(drFinalMarkEntryCriteria)

                End If
            ElseIf (Not IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")) And IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectToolCriteriaId"))) Then
                divId = dtCriteriaMarkEntryNtDn.Rows(i).Item("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")
                ' For a tool-level row, a hit with the row's real tool id drops the row. On a
                ' miss, the lookup is retried with tool id 0: a hit there keeps the row, and a
                ' miss falls back to the trial lookup.
                getToolCount()
                If dtToolCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlid = 0
                    getToolCount()
                    If dtToolCount.Rows.Count = 0 Then
                        getTrialCount()
                        If dtTrialCount.Rows.Count = 0 Then
                            drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                            dtFinal.ImportRow(drFinalMarkEntryCriteria)
                        End If
                    Else
                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                        dtFinal.ImportRow(drFinalMarkEntryCriteria)
                    End If
                End If
            ElseIf (Not IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")) And Not IsDBNull(dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectToolCriteriaId"))) Then
                ' For a criteria-level row, the lookups widen in steps: full ids, then criteria id
                ' 0, then tool id 0 as well, then tool lookups with the real tool id and with tool
                ' id 0, then the trial lookup. A hit with the full ids or with the real tool id
                ' drops the row. A hit at any zeroed step keeps it, and so does a miss at every
                ' step.
                divId = dtCriteriaMarkEntryNtDn.Rows(i).Item("DivisionID")
                criteriaCourseSubTrid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialId")
                criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")
                criteriaCourseSubTrTlCrid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectToolCriteriaId")
                optSubStatus = dtCriteriaMarkEntryNtDn.Rows(i).Item("SubjectStatus")
                getCriteriaCount()
                If dtCriteriaCount.Rows.Count = 0 Then
                    criteriaCourseSubTrTlCrid = 0
                    getCriteriaCount()
                    If dtCriteriaCount.Rows.Count = 0 Then
                        criteriaCourseSubTrTlid = 0
                        getCriteriaCount()
                        If dtCriteriaCount.Rows.Count = 0 Then
                            ' The previous step zeroed the tool id, so the real one is restored
                            ' here before the tool-level lookups.
                            criteriaCourseSubTrTlid = dtCriteriaMarkEntryNtDn.Rows(i).Item("CourseSubjectTrialToolId")
                            getToolCount()
                            If dtToolCount.Rows.Count = 0 Then
                                criteriaCourseSubTrTlid = 0
                                getToolCount()
                                If dtToolCount.Rows.Count = 0 Then
                                    'check for Trial count
                                    getTrialCount()
                                    If dtTrialCount.Rows.Count = 0 Then
                                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                                        dtFinal.ImportRow(drFinalMarkEntryCriteria)
                                    End If
                                Else
                                    drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                                    dtFinal.ImportRow(drFinalMarkEntryCriteria)
                                End If
                            End If
                        Else
                            drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                            dtFinal.ImportRow(drFinalMarkEntryCriteria)
                        End If
                    Else
                        drFinalMarkEntryCriteria = dtCriteriaMarkEntryNtDn.Rows(i)
                        dtFinal.ImportRow(drFinalMarkEntryCriteria)
                    End If
                End If
            End If
            ' The reset matters because the trial-only branch never sets the tool or criteria id,
            ' so without it a trial-only row's lookups would see the previous row's values.
            drFinalMarkEntryCriteria = Nothing
            criteriaCourseSubTrid = 0
            criteriaCourseSubTrTlid = 0
            criteriaCourseSubTrTlCrid = 0
        Next
        Value = 0
        Return dtFinal
    End Function

End Class
