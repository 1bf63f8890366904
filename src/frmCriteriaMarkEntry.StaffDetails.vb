' Loads the entering and checking staff and the entry date for trialEntryById into the teacher,
' checker and date controls.
Imports System.Data.OleDb
Imports System.ComponentModel.Design
Imports System.Type
Imports System.Data.SqlClient


Imports System.Drawing.Color
Imports Microsoft.Reporting.WinForms
Partial Public Class frmCriteriaMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver

#Region "Variables"
#End Region


#Region "procedures"
    Private Sub getStaffDetails(Optional transObj As OleDbTransaction = Nothing)
        ' An id of -1 skips the query and sets both combos to -99999, leaving dtpDate unchanged.
        If trialEntryById = -1 Then
            cboTeacher.SelectedValue = -99999
            cboCheckedBy.SelectedValue = -99999
        Else
            Dim sSql As String = "SELECT USATrialEntryBy.StaffId, USATrialEntryBy.EntryDate,CheckStaffId From USATrialEntryBy " &
                                 "Where (((USATrialEntryBy.TrialEntryById) =" & trialEntryById & "))"
            ' transObj lets the read run inside the caller's transaction; dt is not local, so its
            ' previous contents are replaced.
            dt = getDataTable(sSql, conSchool, transObj)
            ' With no matching row, both combos get -99999, just as for an id of -1.
            If dt.Rows.Count > 0 Then
                ' Each staff column is null-checked on its own, so a missing checker still leaves
                ' the teacher shown.
                If Not IsDBNull(dt.Rows(0)("StaffId")) Then
                    cboTeacher.SelectedValue = dt.Rows(0)("StaffId")
                Else
                    cboTeacher.SelectedValue = -99999
                End If
                If Not IsDBNull(dt.Rows(0)("CheckStaffId")) Then
                    cboCheckedBy.SelectedValue = dt.Rows(0)("CheckStaffId")
                Else
                    cboCheckedBy.SelectedValue = -99999
                End If
            Else
                cboTeacher.SelectedValue = -99999
                cboCheckedBy.SelectedValue = -99999
            End If
            ' dtpDate keeps its current value unless a row was found.
            If dt.Rows.Count > 0 Then
                dtpDate.Value = dt.Rows(0)("EntryDate")
            End If
        End If
    End Sub

#End Region


End Class
