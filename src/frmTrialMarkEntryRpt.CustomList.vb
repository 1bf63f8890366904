' Manages a checkable list of filter choices and a table of saved filter conditions, one row per
' name. listCheck fills lstCustom from a combo box and re-checks the ids already saved under that
' name. customOKk collects the checked ids into strarray and sets index to how many were checked.
' customAdd joins the first index values into an IN condition and stores it with the id list in
' dsCustom. contentDelete removes a name's rows, and customok builds the table that every other
' method reads as Tables(0), so it must run before them.
Imports System.Data.SqlClient
Imports System.Math
Imports Microsoft.VisualBasic.Strings
Imports System.Net.Mail
Imports System.Security.Cryptography
Partial Public Class frmTrialMarkEntryRpt
    Inherits System.Windows.Forms.Form

#Region " Variables "

#End Region


#Region "Custom"

    ''' <summary>
    ''' Column 1 of each list item holds the id that listCheck copied from the combo's first column.
    ''' index ends as the count of checked items, which customAdd later uses as its loop bound.
    ''' </summary>
    Private Sub customOKk()
        Array.Clear(strarray, 0, strarray.Length)
        ' The array only grows, so it is never shorter than the list and the copy below cannot run
        ' past its end.
        If lstCustom.Items.Count > strarray.Length Then ReDim strarray(lstCustom.Items.Count - 1)
        index = 0
        For i As Integer = 0 To lstCustom.Items.Count - 1
            If lstCustom.Items.Item(i).Checked = True Then
                strarray(index) = lstCustom.Items.Item(i).SubItems(1).Text
                index = index + 1
            End If
        Next
    End Sub

    ''' <summary>
    ''' Sets up the Name, Condition and Id columns that contentDelete, customAdd and listCheck read
    ''' by name.
    ''' </summary>
    Private Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    ''' <summary>
    ''' Removes every saved row whose Name matches, so an entry can be replaced before customAdd
    ''' adds it again.
    ''' </summary>
    Private Sub contentDelete(ByVal Name As String)
        If dsCustom.Tables(0).Rows.Count > 0 Then
            For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
                If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                    dsCustom.Tables(0).Rows(i).Delete()
                End If
            Next
            ' Delete only marks rows, and AcceptChanges commits their removal from the table.
            dsCustom.AcceptChanges()
        End If
    End Sub

    ''' <summary>
    ''' Each branch joins value(0) to value(index - 1) with commas, so value({3, 7}) with index 2
    ''' gives "3,7" and Condition becomes Name &amp; " IN(3,7) ". The length of value does not bound
    ''' the loop.
    ''' </summary>
    Private Sub customAdd(ByVal Name As String, ByVal value() As Integer)
        dsCustom.AcceptChanges()

        Dim Condition As String = Nothing
        ' cmbString selects which category variable holds the joined ids. If it matches no
        ' category, Condition stays Nothing and Id is not set.
        If cmbString = clscustomarray.Division Then
            For i As Integer = 0 To index - 1
                If i = 0 Then
                    customDivisionId = value(i)
                Else
                    customDivisionId = customDivisionId & "," & value(i)
                End If
            Next
            Condition = Name & " IN(" & customDivisionId & ") "
        ElseIf cmbString = clscustomarray.Subject Then
            For i As Integer = 0 To index - 1
                If i = 0 Then
                    customCourseId = value(i)
                Else
                    customCourseId = customCourseId & "," & value(i)
                End If
            Next
            Condition = Name & " IN(" & customCourseId & ") "
        ElseIf cmbString = clscustomarray.Assessment Then
            For i As Integer = 0 To index - 1
                If i = 0 Then
                    customAssessId = value(i)
                Else
                    customAssessId = customAssessId & "," & value(i)
                End If
            Next
            Condition = Name & " IN(" & customAssessId & ") "
        ElseIf cmbString = clscustomarray.Trial Then
            For i As Integer = 0 To index - 1
                If i = 0 Then
                    customTrialId = value(i)
                Else
                    customTrialId = customTrialId & "," & value(i)
                End If
            Next
            Condition = Name & " IN(" & customTrialId & ") "
        End If

        Dim count As New Integer
        ' The row count taken before the add is the index of the new row.
        count = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(count).Item("Name") = Name
        dsCustom.Tables(0).Rows(count).Item("Condition") = Condition
        ' Id keeps the bare comma list so listCheck can split it back into ids to re-check.
        If cmbString = clscustomarray.Subject Then
            dsCustom.Tables(0).Rows(count).Item("Id") = customCourseId
        ElseIf cmbString = clscustomarray.Division Then
            dsCustom.Tables(0).Rows(count).Item("Id") = customDivisionId
        ElseIf cmbString = clscustomarray.Assessment Then
            dsCustom.Tables(0).Rows(count).Item("Id") = customAssessId
        ElseIf cmbString = clscustomarray.Trial Then
            dsCustom.Tables(0).Rows(count).Item("Id") = customTrialId
        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the choice list for one combo box and restores the ticks saved under Name in
    ''' dsCustom.
    ''' </summary>
    Private Sub listCheck(ByVal Name As String, ByVal cbo As ComboBox)

        If Not IsNothing(arrayId) Then
            Array.Clear(arrayId, 0, arrayId.Length)
        End If

        lstCustom.Items.Clear()

        If cbo.Name = CboDivison.Name Then
            ' Combo items 0 and 1 are skipped. Item columns 0 and 1 become subitems 1 and 2, and
            ' subitem 0 stays as the item's own blank text. The four branches fill the list the
            ' same way.
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lvt As New ListViewItem
                lvt.SubItems.Add(cbo.Items.Item(i)(0))
                lvt.SubItems.Add(cbo.Items.Item(i)(1))
                lstCustom.Items.Add(lvt)
            Next

        ElseIf cbo.Name = cboAssessment.Name Then
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lvt As New ListViewItem
                lvt.SubItems.Add(cbo.Items.Item(i)(0))
                lvt.SubItems.Add(cbo.Items.Item(i)(1))
                lstCustom.Items.Add(lvt)
            Next

        ElseIf cbo.Name = cboTrial.Name Then
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lvt As New ListViewItem
                lvt.SubItems.Add(cbo.Items.Item(i)(0))
                lvt.SubItems.Add(cbo.Items.Item(i)(1))
                lstCustom.Items.Add(lvt)
            Next
        Else
            For i As Integer = 2 To cbo.Items.Count - 1
                Dim lvt As New ListViewItem
                lvt.SubItems.Add(cbo.Items.Item(i)(0))
                lvt.SubItems.Add(cbo.Items.Item(i)(1))
                lstCustom.Items.Add(lvt)
            Next
        End If


        ' If several rows share Name, the last match supplies the ids.
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                arrayId = Split(dsCustom.Tables(0).Rows(i).Item("Id"), ",")
            End If
        Next

        If Not IsNothing(arrayId) Then
            For i As Integer = 0 To arrayId.Length - 1
                For j As Integer = 0 To lstCustom.Items.Count - 1
                    ' Saved ids are compared as text against subitem 1, the same column customOKk
                    ' reads.
                    If arrayId(i) = lstCustom.Items(j).SubItems(1).Text Then
                        lstCustom.Items(j).Checked = True
                    End If
                Next
            Next

        End If

    End Sub
#End Region


End Class
