Partial Class frmGeneralTabulationRpt
    Inherits System.Windows.Forms.Form

    Friend WithEvents CboDivison As System.Windows.Forms.ComboBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents cboCourse As System.Windows.Forms.ComboBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSMS As System.Windows.Forms.Button
    Friend WithEvents tbSendSms As System.Windows.Forms.TabControl
    Friend WithEvents dgvTrialMarkEntryRpt As System.Windows.Forms.DataGridView
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnLast As System.Windows.Forms.RadioButton
    Friend WithEvents rbnAverage As System.Windows.Forms.RadioButton
    Friend WithEvents rbnTop As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox6 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnTerm As System.Windows.Forms.RadioButton
    Friend WithEvents rbnPeriAssess As System.Windows.Forms.RadioButton
    Friend WithEvents ChkStudentswise As System.Windows.Forms.CheckBox
    Friend WithEvents chkSubjectwise As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents rbnDivision As System.Windows.Forms.RadioButton
    Friend WithEvents rbnCourse As System.Windows.Forms.RadioButton
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents txtBWTo As System.Windows.Forms.TextBox
    Friend WithEvents txtBWFrom As System.Windows.Forms.TextBox
    Friend WithEvents txtLesser As System.Windows.Forms.TextBox
    Friend WithEvents txtGreater As System.Windows.Forms.TextBox
    Friend WithEvents rbnBetween As System.Windows.Forms.RadioButton
    Friend WithEvents rbnLesser As System.Windows.Forms.RadioButton
    Friend WithEvents rbnGreater As System.Windows.Forms.RadioButton
    Friend WithEvents txtLast As System.Windows.Forms.TextBox
    Friend WithEvents txtAverage As System.Windows.Forms.TextBox
    Friend WithEvents txtTop As System.Windows.Forms.TextBox
    Friend WithEvents cboAssess As System.Windows.Forms.ComboBox
    Friend WithEvents cboSection As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents lblAssess As System.Windows.Forms.Label
    Friend WithEvents grpSearch As System.Windows.Forms.GroupBox
    Friend WithEvents btnSelStudents As System.Windows.Forms.Button
    Friend WithEvents txtStudent As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
End Class
