''' <summary>
''' The description (remark) of one student's mark, opened from the mark entry grids
''' (frmTrialMarkEntry, frmToolMarkEntry, frmCriteriaMarkEntry, frmSubSubjectMarkEntry). The caller
''' sets des, admissionNo and FromForm before ShowDialog; OK writes the text into the calling
''' form's htdesList under the admission number as a Long, and an empty text removes it.
''' </summary>
Public Class frmTrialMarkEntryDescription
    Public des As String
    Public admissionNo As Long
    Public FromForm As String

    Private Sub frmTrialMarkEntryDescription_Load(sender As Object, e As EventArgs) Handles Me.Load
        showTitleIcon(Me)
        txtDescription.Text = des
        txtDescription.SelectAll()
    End Sub

    Private Sub btnOK_Click(sender As Object, e As EventArgs) Handles btnOK.Click
        Try
            Dim htdesList As Hashtable = CObj(Application.OpenForms(FromForm)).htdesList
            htdesList.Remove(admissionNo)
            If txtDescription.Text.Trim <> "" Then htdesList.Add(admissionNo, txtDescription.Text.Trim)
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
End Class
