' Keeps the user's custom filter selections, one row per field name, in a single table holding the
' name, an IN condition and the comma-separated ids chosen. customok creates that table and must
' run before the other methods, which all index Tables(0). customAdd records a selection from
' value and frmCustom.index, and contentDelete marks a name's rows deleted. listCheck refills
' frmCustom.lstCustom from a combo box and re-checks the ids last saved for a name.
Imports System.Web
Imports System.Data.DataSet
Imports System.Data.Common
Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports System.Windows.Forms.ListViewItem
Public Class clsCustomArray
    Public arrayId As Array
    Public Course As String = "CourseID"
    Public Part As String = "PartId"
    Public Subject As String = "SubjectId"
    Public Term As String = "TermId"
    Public Trial As String = "TrialId"
    Public Category As String = "CategoryId"
    Public Assessment As String = "AssessmentId"
    Public Division As String = "DivisionID"
    Public SubSubject As String = "SubSubject"
    Public GraphTerm As String = "TermId"
    Public TermCoScho As String = "TermId"
    Public TermRemarks As String = "TermId"
    Public AttendanceTerm As String = "TermId"
    Public dsCustom As New DataSet

    Public Sub customok()
        dsCustom.Clear()
        dsCustom.Tables.Add()
        dsCustom.Tables(0).Columns.Add("Name")
        dsCustom.Tables(0).Columns.Add("Condition")
        dsCustom.Tables(0).Columns.Add("Id")
    End Sub

    Public Sub contentDelete(ByVal Name As String)
        For i As Integer = 0 To dsCustom.Tables(0).Rows.Count - 1
            If dsCustom.Tables(0).Rows(i).Item("Name") = Name Then
                ' Delete only marks the row, which stays counted in Rows.Count until
                ' AcceptChanges, so the loop indexes stay valid while rows are deleted.
                dsCustom.Tables(0).Rows(i).Delete()
            End If
        Next
    End Sub

    Public Sub customAdd(ByVal Name As String, ByVal value() As Int32)
        ' Commits earlier contentDelete marks, so deleted rows are gone before Rows.Count is read
        ' as the new row's position.
        dsCustom.AcceptChanges()
        Dim strCondition, strName, strValue As String
        Dim intCount As Integer

        ' Only the first frmCustom.index entries of value are joined. With Name TermId, values 3
        ' and 5 and index 2, the condition becomes "TermId IN(3,5) " and Id becomes "3,5".
        For i As Integer = 0 To frmCustom.index - 1
            If i = 0 Then
                strValue = value(i)

            Else
                strValue = strValue & "," & value(i)
            End If
        Next

        strCondition = Name + " IN(" + strValue + ") "

        intCount = dsCustom.Tables(0).Rows.Count
        dsCustom.Tables(0).Rows.Add()
        dsCustom.Tables(0).Rows(intCount).Item("Name") = Name
        dsCustom.Tables(0).Rows(intCount).Item("Condition") = strCondition
        dsCustom.Tables(0).Rows(intCount).Item("Id") = strValue
    End Sub


    Public Sub listCheck(ByVal Name As String, cbo As ComboBox)
        Dim dtCustom As DataTable

        frmCustom.lstCustom.Items.Clear()
        ' Combo entries from index 2 on are listed. SubItems(1) holds each item's first column,
        ' and the saved ids are matched against it.
        For i = 2 To cbo.Items.Count - 1

            Dim lstItem As New ListViewItem
            lstItem.SubItems.Add(cbo.Items(i)(0))
            lstItem.SubItems.Add(cbo.Items(i)(1))
            frmCustom.lstCustom.Items.Add(lstItem)

        Next

        arrayId = Nothing
        ' If several rows share Name, the ids of the last one win.
        For i = 0 To Me.dsCustom.Tables(0).Rows.Count - 1
            If Me.dsCustom.Tables(0).Rows(i)("Name") = Name Then
                arrayId = Split(Me.dsCustom.Tables(0).Rows(i)("Id"), ",")
            End If
        Next
        If IsNothing(arrayId) = False Then
            For i As Integer = 0 To arrayId.Length - 1

                For index As Integer = 0 To frmCustom.lstCustom.Items.Count - 1
                    If arrayId(i) = frmCustom.lstCustom.Items(index).SubItems(1).Text Then

                        frmCustom.lstCustom.Items(index).Checked = True


                    End If
                Next
            Next
        End If
    End Sub

End Class
