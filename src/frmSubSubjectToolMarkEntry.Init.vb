' The init method runs initForm, which passes this form to showTitleIcon, and then calls
' refreshForm.
Partial Public Class frmSubSubjectToolMarkEntry
    Inherits System.Windows.Forms.Form

    Private Sub init()
        initForm()
        refreshForm()
    End Sub

    Private Sub initForm()
        Call showTitleIcon(Me)

    End Sub

End Class
