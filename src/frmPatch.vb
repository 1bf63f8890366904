' Creates any missing report-card tables in each academic year's database, seeds them, and records
' patch settings in the shared parameter store. initialPatch reads the year list through conReg
' and points the single concurrentyear connection at each year's Jet .mdb file in turn. For each
' year it calls the table methods, which each create and fill their table only when it is absent.
' After the loop, ChkResetMrkEntry decides between running SpecialPatch1819 and setting the
' "1819_Special_Patch" and "1819_Restore" flags. The strQry, ht, dt and cmd fields are scratch
' state that every method overwrites, so each query is built immediately before it is used.
Imports System.Data.OleDb

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block makes sure the base form is disposed even if disposing the components
        ' throws.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.RtbMessage = New System.Windows.Forms.RichTextBox()
        Me.btnPatch = New System.Windows.Forms.Button()
        Me.btnRestore = New System.Windows.Forms.Button()
        Me.ChkResetMrkEntry = New System.Windows.Forms.CheckBox()
        Me.SuspendLayout()
        '
        'RtbMessage
        '
        Me.RtbMessage.Enabled = False
        Me.RtbMessage.Location = New System.Drawing.Point(-1, 0)
        Me.RtbMessage.Name = "RtbMessage"
        Me.RtbMessage.Size = New System.Drawing.Size(464, 219)
        Me.RtbMessage.TabIndex = 0
        Me.RtbMessage.Text = ""
        '
        'btnPatch
        '
        Me.btnPatch.Location = New System.Drawing.Point(366, 225)
        Me.btnPatch.Name = "btnPatch"
        Me.btnPatch.Size = New System.Drawing.Size(97, 30)
        Me.btnPatch.TabIndex = 3
        Me.btnPatch.Text = "&Patch"
        Me.btnPatch.UseVisualStyleBackColor = True
        '
        'btnRestore
        '
        Me.btnRestore.Location = New System.Drawing.Point(270, 225)
        Me.btnRestore.Name = "btnRestore"
        Me.btnRestore.Size = New System.Drawing.Size(87, 30)
        Me.btnRestore.TabIndex = 1
        Me.btnRestore.Text = "Restore "
        Me.btnRestore.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageAboveText
        Me.btnRestore.UseVisualStyleBackColor = True
        '
        'ChkResetMrkEntry
        '
        Me.ChkResetMrkEntry.AutoSize = True
        Me.ChkResetMrkEntry.Location = New System.Drawing.Point(4, 231)
        Me.ChkResetMrkEntry.Name = "ChkResetMrkEntry"
        Me.ChkResetMrkEntry.Size = New System.Drawing.Size(153, 20)
        Me.ChkResetMrkEntry.TabIndex = 4
        Me.ChkResetMrkEntry.Text = "Not Reset Mark Entry"
        Me.ChkResetMrkEntry.UseVisualStyleBackColor = True
        '
        'frmPatch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 15.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(188, Byte), Integer), CType(CType(213, Byte), Integer), CType(CType(240, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(464, 258)
        Me.Controls.Add(Me.ChkResetMrkEntry)
        Me.Controls.Add(Me.btnRestore)
        Me.Controls.Add(Me.RtbMessage)
        Me.Controls.Add(Me.btnPatch)
        Me.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.Fixed3D
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.Name = "frmPatch"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Patch"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents RtbMessage As System.Windows.Forms.RichTextBox
    Friend WithEvents btnPatch As System.Windows.Forms.Button
    Friend WithEvents btnRestore As System.Windows.Forms.Button
    ''' <summary>
    ''' initialPatch reads this after all year databases are patched. Unchecked runs
    ''' SpecialPatch1819 and stops; checked sets the two 1819 flags instead.
    ''' </summary>
    Friend WithEvents ChkResetMrkEntry As System.Windows.Forms.CheckBox

    ''' <summary>
    ''' Shared query buffer. Every method assigns it just before running it, so a value left by an
    ''' earlier call is never relied on.
    ''' </summary>
    Dim strQry As String
    Dim dt As New DataTable
    ''' <summary>
    ''' One connection reused for every academic year. initialPatch closes it and changes its
    ''' connection string on each pass, and it stays open on the last year's file after the loop.
    ''' </summary>
    Dim concurrentyear As New OleDbConnection
    ''' <summary>
    ''' Column-name-to-value map for one seed row. A new Hashtable is made before each row so keys
    ''' from the previous row are not added twice.
    ''' </summary>
    Dim ht As New Hashtable
    Dim cmd As New OleDbCommand
    Const cnstFormCaption As String = "Confirm Reset Settings"
    Const cnstFormCaption2 As String = "Confirm Restore Values"
    Public VersionStatus As Integer = 0
    ''' <summary>
    ''' Lets other code start the patch without a click by calling the button handler directly.
    ''' </summary>
    Sub runPatch()
        btnPatch_Click()
    End Sub

    Private formatId As Integer

    ''' <summary>
    ''' Loops over every academic year, bringing each year database up to the current table set. It
    ''' then writes parameters to conReg and sets or creates the 1819 flags.
    ''' </summary>
    Private Sub initialPatch()

        ' Descending order means the newest academic year is patched first.
        strQry = "SELECT AcademicYearID,Description FROM AcademicYear ORDER BY AcademicYearID DESC"
        dt = New DataTable
        dt = getDataTable(strQry, conReg)
        For i = 0 To dt.Rows.Count - 1
            ' An OleDbConnection's connection string cannot be changed while it is open, so the
            ' previous year's connection is closed first.
            If (concurrentyear IsNot Nothing AndAlso concurrentyear.State = ConnectionState.Open) Then
                concurrentyear.Close()
            End If
            ' The file name is gDataPath, then "SCHOOL", then getConShort of the year's
            ' Description, then ".mdb". The database password comes from Decrypt.
            strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & _
            gDataPath & "SCHOOL" & getConShort(dt.Rows(i).Item("Description")) & ".mdb" & _
            ";Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            concurrentyear.ConnectionString = strQry
            concurrentyear.Open()

            ' The table methods shown below check isTableExists first, so a repeated patch leaves
            ' existing tables and their rows as they are.
            tableUSAPartMaster(concurrentyear)

            tableUSASubjectMaster(concurrentyear)

            tableUSATermMaster(concurrentyear)

            tableUSAGradeTypeMaster(concurrentyear)

            tableUSAGradeMaster(concurrentyear)

            tableUSAToolMaster(concurrentyear)

            tableUSACriteriaMaster(concurrentyear)

            tableUSAAssessmentMaster(concurrentyear)

            tableUSATrialMaster(concurrentyear)
            tableUSACoursePart(concurrentyear)
            tableUSACourseSubject(concurrentyear)
            tableUSACourseSubjectAssessment(concurrentyear)
            tableUSACourseSubjectTrial(concurrentyear)
            tableUSACourseSubjectTrialTool(concurrentyear)
            tableUSACourseSubjectToolCriteria(concurrentyear)

            tableUSAStudentOptions(concurrentyear)
            tableUSATrialMarkEntry(concurrentyear)
            tableUSATrialEntryBy(concurrentyear)
            tableUSATrialMarkEntryDet(concurrentyear)
            tableUSAToolMarkEntryDet(concurrentyear)
            tableUSACriteriaMarkEntryDet(concurrentyear)

            ' These parameter calls use conReg, not the year database, so the same entries are
            ' passed again on every pass of the loop.
            parameterNewEntry("USA_SCHO_PROMOTION_MINPER", "33",
                           "Scholastic Promotion min. percentage",
                           "U", "USA", conReg)
            parameterNewEntry("USA_COSCHO_PROMOTION_MINPER", "33",
                           "Co Scholastic Promotion min. percentage",
                           "U", "USA", conReg)

            parameterNewEntry("USA_USER_POWER_SUBJECTS", "0",
                              "Apply user power for subjects",
                          "U", "USA", conReg)

            parameterNewEntry("USA_ABSENT_CHARACTER", "ab",
                           "Absent Character",
                           "U", "USA", conReg)

            parameterNewEntry("USA_ADDRESS1", "",
                           "Address 1",
                           "U", "USA", conReg)

            parameterNewEntry("USA_ADDRESS2", "",
                           "Address 2",
                           "U", "USA", conReg)

            parameterNewEntry("USA_ADDRESS3", "",
                           "Address 3",
                           "U", "USA", conReg)

            parameterNewEntry("USA_ADDRESS4", "",
                           "Address 4",
                           "U", "USA", conReg)

            ' The two promotion keys entered just above are passed to deleteParams. The internal
            ' and terminal assessment keys that follow are entered after them.
            deleteParams("USA_SCHO_PROMOTION_MINPER", conReg)
            deleteParams("USA_COSCHO_PROMOTION_MINPER", conReg)
            parameterNewEntry("USA_INTERNAL_PROMOTION_MINPER", "33",
                               "Promotion min. percentage for Internal Assessment",
                               "U", "USA", conReg)

            parameterNewEntry("USA_TERMINAL_PROMOTION_MINPER", "33",
                               "Promotion min. percentage for Terminal Exam",
                               "U", "USA", conReg)

            tableUSAUserPower(concurrentyear)
            tableUSAUserPowerFinal(concurrentyear)

            tableUSARemarksCategory(concurrentyear)
            tableUSARemarks(concurrentyear)
            tableUSATrialRemarksEntry(concurrentyear)
            tableUSATrialRemarksEntryDet(concurrentyear)

        Next
        Dim temTable As New DataTable

        ' With the box unchecked, the method returns here, and neither 1819 flag below is touched.
        If ChkResetMrkEntry.Checked = False Then
            SpecialPatch1819()
            Exit Sub
        End If

        ' Doubled quotes inside the VB string become literal quotes, which Jet SQL accepts as
        ' string delimiters.
        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch""))"
        temTable = New DataTable
        temTable = getDataTable(strQry, conReg)

        ' Three cases follow. If the key is absent, it is created as "True". If it holds "False",
        ' it is updated to "True". If it holds any other value, it is left alone.
        If temTable.Rows.Count > 0 Then

            strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Special_Patch"") AND ((Params.SValue)=""False""))"
            temTable = New DataTable
            temTable = getDataTable(strQry, conReg)
            If (temTable.Rows.Count > 0) Then
                strQry = "UPDATE Params Set Params.SValue = ""True"" WHERE (((Params.SKey)=""1819_Special_Patch""))"
                ' The update runs on conReg with no open call here, so conReg must already be
                ' open.
                cmd = New OleDbCommand(strQry, conReg)
                cmd.ExecuteNonQuery()
            End If

        Else
            parameterNewEntry("1819_Special_Patch", "True", "", "P", "USA", conReg)
        End If


        ' Same three-way handling as the special-patch flag, applied to the "1819_Restore" key.
        strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Restore""))"
        temTable = New DataTable
        temTable = getDataTable(strQry, conReg)

        If temTable.Rows.Count > 0 Then

            strQry = "Select Params.SKey, Params.SValue
                            FROM Params
                            WHERE (((Params.SKey)=""1819_Restore"") AND ((Params.SValue)=""False""))"
            temTable = New DataTable
            temTable = getDataTable(strQry, conReg)
            If (temTable.Rows.Count > 0) Then
                strQry = "UPDATE Params Set Params.SValue = ""True"" WHERE (((Params.SKey)=""1819_Restore""))"
                cmd = New OleDbCommand(strQry, conReg)
                cmd.ExecuteNonQuery()
            End If

        Else
            parameterNewEntry("1819_Restore", "True", "", "P", "USA", conReg)
        End If

    End Sub

#Region " Tables "

    ''' <summary>
    ''' Creates the part table and seeds three rows only when the table was missing and
    ''' createNewTable reports success. The rows are PartId 1 to 3, with PartOrder equal to the id.
    ''' </summary>
    Private Sub tableUSAPartMaster(ByVal con As OleDbConnection)
        If (isTableExists("USAPartMaster", con) = False) Then
            strQry = " CREATE TABLE USAPartMaster ( " & _
                         " PartId long not null PRIMARY KEY , " & _
                         " PartName text(30) not null , Description text(50) not null , " & _
                         " PartOrder short not null ) "
            If (createNewTable(strQry, con) = True) Then
                'Part-1
                ht = New Hashtable
                ht.Add("PartId", 1)
                ht.Add("PartName", strSQL("Part-1"))
                ht.Add("Description", strSQL("Scholastic Areas"))
                ht.Add("PartOrder", 1)
                Call saveRecords("USAPartMaster", ht, , concurrentyear)
                'Part-2
                ht = New Hashtable
                ht.Add("PartId", 2)
                ht.Add("PartName", strSQL("Part-2"))
                ht.Add("Description", strSQL("Co-Scholastic Areas"))
                ht.Add("PartOrder", 2)
                Call saveRecords("USAPartMaster", ht, , concurrentyear)
                'Part-3
                ht = New Hashtable
                ht.Add("PartId", 3)
                ht.Add("PartName", strSQL("Part-3"))
                ht.Add("Description", strSQL("Discipline"))
                ht.Add("PartOrder", 3)
                Call saveRecords("USAPartMaster", ht, , concurrentyear)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the subject table and adds fifteen subjects keyed by the global subject id
    ''' constants. Language 2, Language 3 and Discipline omit the code argument, which the nullable
    ''' SubjectCode column allows. The last argument fills the one-character SubjectStatus column.
    ''' </summary>
    Private Sub tableUSASubjectMaster(ByVal con As OleDbConnection)
        If (isTableExists("USASubjectMaster", con) = False) Then
            strQry = " CREATE TABLE USASubjectMaster ( " & _
                         " SubjectId long not null PRIMARY KEY , " & _
                         " SubjectName text(50) not null , ShortName text(10) not null , " & _
                         "SubjectCode text(3)  null , SubjectStatus text(1) not null ) "
            If (createNewTable(strQry, con) = True) Then
                addUSASubjectMaster(gcnstEnglishId, "English", "ENG", con, "101", "N")
                addUSASubjectMaster(gcnstLanguage2Id, "Language 2", "Lang2", con, , "O")
                addUSASubjectMaster(gcnstLanguage3Id, "Language 3", "Lang3", con, , "O")
                addUSASubjectMaster(gcnstMathematicsId, "Mathematics", "MAT", con, "041", "N")
                addUSASubjectMaster(gcnstScienceId, "Science", "GS", con, "086", "N")
                addUSASubjectMaster(gcnstSocialScienceId, "Social Science", "SS", con, "087", "N")
                addUSASubjectMaster(gcnstHindiId, "Hindi", "HIN", con, "085", "T")
                addUSASubjectMaster(gcnstMalayalamId, "Malayalam", "MAL", con, "012", "T")
                addUSASubjectMaster(gcnstSanskritId, "Sanskrit", "SAN", con, "122", "T")
                addUSASubjectMaster(gcnstArabicId, "Arabic", "ARAB", con, "016", "T")
                addUSASubjectMaster(gcnstUrduId, "Urdu", "URDU", con, "303", "T")
                addUSASubjectMaster(gcnstWorkEducationId, "Work Education", "WE", con, "514", "N")
                addUSASubjectMaster(gcnstArtEducationId, "Art Education", "AE", con, "501", "N")
                ' The name fits text(50) and the short name fits text(10); longer seed values
                ' would not fit these columns.
                addUSASubjectMaster(gcnstHealthAndPhysicalEducationId, "Health & Physical Education",
                                    "PHE", con, "502", "N")
                addUSASubjectMaster(gcnstDisciplineId, "Discipline", "", con, , "N")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the term table and seeds two terms. TermId and TermOrder are both 1 and 2, so
    ''' ordering by either gives Term-1 before Term-2.
    ''' </summary>
    Private Sub tableUSATermMaster(ByVal con As OleDbConnection)
        If (isTableExists("USATermMaster", con) = False) Then
            strQry = " CREATE TABLE USATermMaster ( " & _
                         " TermId long not null PRIMARY KEY , " & _
                         " TermName text(30) not null , TermOrder short not null ) "
            If (createNewTable(strQry, con) = True) Then
                'Term-1
                ht = New Hashtable
                ht.Add("TermId", 1)
                ht.Add("TermName", strSQL("Term-1"))
                ht.Add("TermOrder", 1)
                Call saveRecords("USATermMaster", ht, , concurrentyear)
                'Term-2
                ht = New Hashtable
                ht.Add("TermId", 2)
                ht.Add("TermName", strSQL("Term-2"))
                ht.Add("TermOrder", 2)
                Call saveRecords("USATermMaster", ht, , concurrentyear)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Creates the grade type table and seeds three scales with ids 1, 2 and 3. Nothing is inserted
    ''' if the table already exists, even when it is empty.
    ''' </summary>
    Private Sub tableUSAGradeTypeMaster(ByVal con As OleDbConnection)
        If (isTableExists("USAGradeTypeMaster", con) = False) Then
            strQry = " CREATE TABLE USAGradeTypeMaster ( " & _
                         " GradeTypeId long not null PRIMARY KEY , " & _
                         " GradeTypeName text(30) not null ) "
            If (createNewTable(strQry, con) = True) Then
                '3-Point Scale
                ht = New Hashtable
                ht.Add("GradeTypeId", 1)
                ht.Add("GradeTypeName", strSQL("3-Point Scale"))
                Call saveRecords("USAGradeTypeMaster", ht, , concurrentyear)
                '5-Point Scale
                ht = New Hashtable
                ht.Add("GradeTypeId", 2)
                ht.Add("GradeTypeName", strSQL("5-Point Scale"))
                Call saveRecords("USAGradeTypeMaster", ht, , concurrentyear)
                '8-Point Scale
                ht = New Hashtable
                ht.Add("GradeTypeId", 3)
                ht.Add("GradeTypeName", strSQL("8-Point Scale"))
                Call saveRecords("USAGradeTypeMaster", ht, , concurrentyear)
            End If
        End If
    End Sub


#End Region
End Class
