<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmHistoryGraph
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.lblAssess = New System.Windows.Forms.Label()
        Me.cboCourse = New System.Windows.Forms.ComboBox()
        Me.CboDivision = New System.Windows.Forms.ComboBox()
        Me.cboStudent = New System.Windows.Forms.ComboBox()
        Me.btnView = New System.Windows.Forms.Button()
        Me.btnRefresh = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.rvHistoryGraph = New Microsoft.Reporting.WinForms.ReportViewer()
        Me.SuspendLayout()
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(12, 15)
        Me.Label1.Size = New System.Drawing.Size(70, 18)
        Me.Label1.Text = "Course"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(12, 45)
        Me.Label2.Size = New System.Drawing.Size(70, 18)
        Me.Label2.Text = "Division"
        '
        'lblAssess
        '
        Me.lblAssess.Location = New System.Drawing.Point(12, 75)
        Me.lblAssess.Size = New System.Drawing.Size(70, 18)
        Me.lblAssess.Text = "Student"
        '
        'cboCourse
        '
        Me.cboCourse.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboCourse.Location = New System.Drawing.Point(88, 12)
        Me.cboCourse.Name = "cboCourse"
        Me.cboCourse.Size = New System.Drawing.Size(220, 21)
        Me.cboCourse.TabIndex = 0
        '
        'CboDivision
        '
        Me.CboDivision.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDivision.Location = New System.Drawing.Point(88, 42)
        Me.CboDivision.Name = "CboDivision"
        Me.CboDivision.Size = New System.Drawing.Size(220, 21)
        Me.CboDivision.TabIndex = 1
        '
        'cboStudent
        '
        Me.cboStudent.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboStudent.Location = New System.Drawing.Point(88, 72)
        Me.cboStudent.Name = "cboStudent"
        Me.cboStudent.Size = New System.Drawing.Size(220, 21)
        Me.cboStudent.TabIndex = 2
        '
        'btnView
        '
        Me.btnView.Location = New System.Drawing.Point(330, 12)
        Me.btnView.Name = "btnView"
        Me.btnView.Size = New System.Drawing.Size(75, 25)
        Me.btnView.TabIndex = 3
        Me.btnView.Text = "&View"
        '
        'btnRefresh
        '
        Me.btnRefresh.Location = New System.Drawing.Point(330, 42)
        Me.btnRefresh.Name = "btnRefresh"
        Me.btnRefresh.Size = New System.Drawing.Size(75, 25)
        Me.btnRefresh.TabIndex = 4
        Me.btnRefresh.Text = "&Refresh"
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(330, 72)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(75, 25)
        Me.btnClose.TabIndex = 5
        Me.btnClose.Text = "&Close"
        '
        'rvHistoryGraph
        '
        Me.rvHistoryGraph.Location = New System.Drawing.Point(12, 105)
        Me.rvHistoryGraph.Name = "rvHistoryGraph"
        Me.rvHistoryGraph.Size = New System.Drawing.Size(760, 440)
        Me.rvHistoryGraph.TabIndex = 6
        '
        'frmHistoryGraph
        '
        Me.ClientSize = New System.Drawing.Size(784, 557)
        Me.Controls.Add(Me.rvHistoryGraph)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.btnRefresh)
        Me.Controls.Add(Me.btnView)
        Me.Controls.Add(Me.cboStudent)
        Me.Controls.Add(Me.CboDivision)
        Me.Controls.Add(Me.cboCourse)
        Me.Controls.Add(Me.lblAssess)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.KeyPreview = True
        Me.Name = "frmHistoryGraph"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "History Graph"
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents CboDivision As System.Windows.Forms.ComboBox
    Friend WithEvents cboStudent As System.Windows.Forms.ComboBox
    Friend WithEvents btnView As System.Windows.Forms.Button
    Friend WithEvents btnRefresh As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents rvHistoryGraph As Microsoft.Reporting.WinForms.ReportViewer
End Class
