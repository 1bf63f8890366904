''' <summary>
''' The custom list that clsCustomArray fills and reads, with only the members it uses.
''' </summary>
Public Class frmCustom
    Inherits System.Windows.Forms.Form

    Friend WithEvents lstCustom As New System.Windows.Forms.ListView With {.CheckBoxes = True, .View = View.Details, .Dock = DockStyle.Fill}
    Public index As Integer

    Public Sub New()
        lstCustom.Columns.Add("")
        lstCustom.Columns.Add("Id")
        lstCustom.Columns.Add("Name")
        Controls.Add(lstCustom)
    End Sub
End Class
