' Sets up and resets the course subject criteria form. init runs the setup helpers and then
' refreshform, which fills the criteria grid, sets the stored record ids to -1, re-enables the
' inputs and applies save and delete permissions. refreshSaveform is a lighter reset that keeps
' the earlier selections and clears only the tool and criteria mark.
Imports System.Data.SqlClient
Imports System.Math


Partial Public Class frmCourseSubjectCriteria
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The caption is the key passed to isActionAvailable for permission checks.
    ''' </summary>
    Private Const cnstformCaption As String = "Course Subject Criteria"


    ''' <summary>
    ''' refreshform runs last, so its resets and permission settings take effect after the other
    ''' setup calls.
    ''' </summary>
    Private Sub init()
        initform()
        customok()
        listLoad()
        refreshform()
    End Sub

    Private Sub initcombo()
        ' Each combo's DataSource is cleared before the fill, so it is rebound from scratch.
        cboSection.DataSource = Nothing
        ucboFillBySort("SectionID", "Description", "Sections", cboSection, conSchool, False, False, True, False, False, "2", "Asc", "SlOrder", Nothing)
        cboCourse.DataSource = Nothing
        ' The "where 1=2" condition matches no rows, so this combo starts empty; only the section
        ' combo gets real rows here.
        ucboFillBySort("CourseID", "Description", "Courses where 1=2 ", cboCourse, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboPart.DataSource = Nothing
        ucboFillBySort("USAPartMaster.PartId", "USAPartMaster.Description", "USAPartMaster WHERE 1=2", cboPart, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboSubject.DataSource = Nothing
        ucboFillBySort("SubjectId", "SubjectName", "USASubjectMaster where 1=2", cboSubject, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        cboAssessment.DataSource = Nothing
        ucboFillBySort("AssessmentId", "AssessmentName", "USAAssessmentMaster where 1=2 ", cboAssessment, conSchool, False, False, True, False, False, "2", "Asc", "", Nothing)
        fillInitTerm()
        fillInitTrial()
        fillInitTool()
    End Sub

    'To reset the form
    Private Sub refreshform()
        filldgvCriteria()
        ' Setting each id to -1 keeps no earlier record selection.
        courseSubjectToolCriteriaId = -1
        courseSubToolTerm1Id = -1
        courseSubToolTerm2Id = -1
        courseSubjectToolId = -1
        courseSubTrialId = -1
        courseSubjectTrialToolId = -1
        cboSection.Select()
        PnlCustom.Visible = False
        uEnableControls(True, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, cboTool, txtMaxMark, txtCriteriaMaxmark, btnSave, btnShow, btnDelete)
        chkCustomSelectAll.Checked = False
        contentDelete(clscustomarray.Trial)
        txtMaxMark.Text = ""
        txtMaxMark.ReadOnly = True
        txtCriteriaMaxmark.Text = ""
        txtCriteriaMaxmark.ReadOnly = True
        dgvList.Visible = False
        initGrid()
        ' These lines follow uEnableControls(True, ...), so they disable save or delete when the
        ' action is not permitted.
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
    End Sub

    'To reset the form
    Private Sub refreshSaveform()
        ' The section-to-trial selections and stored ids are left as they are.
        initGrid()
        txtCriteriaMaxmark.Text = ""
        cboTool.SelectedValue = -99999
        cboTool.Select()
        PnlCustom.Visible = False
        uEnableControls(True, dgvCourseSubjectCriteria, cboSection, cboCourse, cboPart, cboSubject, cboAssessment, cboTerm, cboTrial, cboTool, txtMaxMark, txtCriteriaMaxmark, btnSave, btnShow, btnDelete)
        btnSave.Enabled = isActionAvailable(cnstformCaption, gEnumAction.SaveAction)
        btnDelete.Enabled = isActionAvailable(cnstformCaption, gEnumAction.DeleteAction)
        dgvList.Visible = False
    End Sub

    Private Sub fillInitTerm()
        cboTerm.DataSource = Nothing
        ' Term rows are ordered by TermOrder, but the 1=2 condition leaves the combo empty at
        ' first.
        ucboFillBySort("TermId", "TermName", "USATermMaster where 1=2", cboTerm, conSchool, False, False, True, False, False, "2", "Asc", "TermOrder", Nothing)
    End Sub

End Class
