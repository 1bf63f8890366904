' Rebuilds the dgvToolMarkEntry grade grid for the selected subject, division and option, and
' decides which assessment tools the logged-in user may grade. When gLoginUserPowerId is not 1, it
' first reads finalised, date-locked tools from the USAUserPowerFinal tables into a
' comma-separated ToolId list. It then queries USAUserPower for the tools granted to the user and
' passes those ToolIds to getCourseSubjectTrialTools to get dtToolLck. The full tool set, read
' with an empty filter, drives the Delete button and the grid layout: five fixed columns, one
' grade combo column per tool, then total, percentage, grade id, overall grade and a Description
' button. Two hidden top rows carry per-tool data, and students from dtStudentList follow from row
' 2 with grades from dtToolMarkList, while form-level state such as dtUserLck, dtToolLck, Tool,
' statusTool, dtcolCount, colIndex, htdesList and flagDelete is reset and refilled along the way.
Option Strict Off
Option Explicit On
Imports System
Imports System.Data.OleDb
Imports Microsoft.Reporting.WinForms
Partial Public Class frmToolMarkEntry
	Inherits System.Windows.Forms.Form
	Implements IObserver
	
	''' <summary>
	''' Expects dtStudentList to carry AdmissionNo, ClassNo and Name, and dtToolMarkList to carry
	''' AdmissionNo, TrialEntryDetId, CourseSubjectTrialToolId, ToolGradeId, GradeId, GradeName and
	''' Description, as read below. AdmissionNo is spliced unquoted into DataTable filters, so it
	''' has to be numeric. transObj is passed on to every query and helper call here.
	''' </summary>
	Private Sub fillGridGradeEntry(ByVal dtStudentList As DataTable, ByVal dtToolMarkList As DataTable, Optional ByVal transObj As OleDbTransaction = Nothing)
		' Holds every tool of the trial, unfiltered; its row count is compared with dtToolLck to
		' tell whether the user may grade all tools.
		Dim dtCourseSubjectToolsAll As New DataTable() 'Tools
		Dim stSql As String = String.Empty
		' Comma-separated ToolIds of finalised, locked tools; while it stays empty, the plain
		' USAUserPower queries are used instead of the NOT IN variants.
		Dim toollist As String = ""
		' Starts as an empty table, so the Rows.Count check after the lock lookup also works when
		' no lock query runs at all.
		Dim dtfinaltoollck As New DataTable
		Dim arrColIndex As List(Of Integer)
		Dim hshTable As Hashtable
		Dim i As Integer
		
		Dim GradeId As Integer
		Dim lngStudentCode As Long
		Dim cellColIndex As Integer
		
		Dim ComboCell As DataGridViewComboBoxCell

		'Tool locking and unlocking
		If gLoginUserPowerId <> 1 Then
			' -1 marks "not found" for both ids, and each later step checks for it before going
			' on.
			Dim UserPowerFinalId As Integer = -1
			Dim UserPowerFinalOptionId As Integer = -1
			'RALLEREL-92
			stSql = "SELECT  FinalId" & vbCrLf & _
					"                         FROM   USAUserPowerFinal" & vbCrLf & _
					"                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
			Dim Cmd As OleDbCommand
			' OleDb requires a command on a connection that has a pending local transaction to
			' carry that transaction, so each query is built both with and without transObj.
			If transObj Is Nothing Then
				Cmd = New OleDbCommand(stSql, conSchool)
			Else
				Cmd = New OleDbCommand(stSql, conSchool, transObj)
			End If
			' ExecuteScalar returns Nothing when no row matches, so UserPowerFinalId keeps -1 and
			' the rest of the lock lookup is skipped; with several matching rows, only the first
			' row's FinalId is used.
			If (Cmd.ExecuteScalar IsNot Nothing) Then
				UserPowerFinalId = Cmd.ExecuteScalar
			End If
			If UserPowerFinalId <> -1 Then
				' Looks for any sub-subject rows of this final; the locked tool list is read only
				' when there are none.
				stSql = "SELECT distinct 1" & vbCrLf & _
						"                    FROM USAUserPowerFinalSubSubject" & vbCrLf & _
						"                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & UserPowerFinalId & "))"
				If transObj Is Nothing Then
					Cmd = New OleDbCommand(stSql, conSchool)
				Else
					Cmd = New OleDbCommand(stSql, conSchool, transObj)
				End If
				If Cmd.ExecuteScalar Is Nothing Then
					' With the option combo enabled, the lock is narrowed to the FinalOptionId of
					' the selected option; otherwise all finalised tools of the final are
					' considered.
					If cboOption.Enabled Then
						stSql = "SELECT  USAUserPowerFinalOption.FinalOptionId" & vbCrLf & _
								"                                    FROM  USAUserPowerFinalOption INNER JOIN" & vbCrLf & _
								"                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId" & vbCrLf & _
								"                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & UserPowerFinalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"
						If transObj Is Nothing Then
							Cmd = New OleDbCommand(stSql, conSchool)
						Else
							Cmd = New OleDbCommand(stSql, conSchool, transObj)
						End If
						If (Cmd.ExecuteScalar IsNot Nothing) Then
							UserPowerFinalOptionId = Cmd.ExecuteScalar
							If UserPowerFinalOptionId <> -1 Then
								' Takes tools flagged Finalised = 'Y' whose LockDate is on or
								' before the server date. The date is written as a #MM/dd/yyyy#
								' literal with the invariant culture, so the local regional
								' settings cannot swap day and month.
								stSql = "Select USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId" & vbCrLf & _
										"                                            FROM    USAUserPowerFinalTool INNER JOIN" & vbCrLf & _
										"                                            USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId" & vbCrLf & _
										"                                            WHERE (USAUserPowerFinalTool.FinalId = " & UserPowerFinalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & UserPowerFinalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND " & vbCrLf & _
										"                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= " & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
								If transObj Is Nothing Then
									dtfinaltoollck = getDataTable(stSql, conSchool, Nothing)
								Else
									dtfinaltoollck = getDataTable(stSql, conSchool, transObj)
								End If
							End If
						End If
					Else
						' Same locked-tool query without the FinalOptionId condition, used when no
						' option is selected.
						stSql = "Select   USAUserPowerFinalTool.FinalToolId,USAUserPowerFinalTool.ToolId" & vbCrLf & _
								"                                        FROM      USAUserPowerFinalTool INNER JOIN" & vbCrLf & _
								"                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId" & vbCrLf & _
								"                                        WHERE    (USAUserPowerFinalTool.FinalId = " & UserPowerFinalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <=" & "#" & Convert.ToDateTime(getServerDate()).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
						If transObj Is Nothing Then
							dtfinaltoollck = getDataTable(stSql, conSchool, Nothing)
						Else
							dtfinaltoollck = getDataTable(stSql, conSchool, transObj)
						End If
					End If
				End If
			End If
		End If

		' Joins the non-null ToolIds with commas: rows with ToolId 3, NULL and 7 give "3," after
		' the first row, skip the second, and end as "3,7".
		If dtfinaltoollck.Rows.Count > 0 Then
			For toollck As Integer = 0 To dtfinaltoollck.Rows.Count - 1
				If Not IsDBNull(dtfinaltoollck.Rows(toollck).Item("ToolId")) Then
					toollist = toollist + dtfinaltoollck.Rows(toollck).Item("ToolId").ToString()
					toollist = toollist + If((toollck < dtfinaltoollck.Rows.Count - 1), ",", String.Empty)
				End If
			Next
		End If	'Tool locking and unlocking

		' Resets the shared lock state before recomputing it; flagDelete is set back to 1 only
		' after a grid is built further down.
		dtUserLck.Clear()
		dtToolLck.Clear()
		Tool = ""
		' dtcolCount is rebuilt with a single ColIndex column and no rows; only the second grid
		' branch adds rows to it.
		dtcolCount.Columns.Clear()
		dtcolCount.Columns.Add("ColIndex")
		dtcolCount.Rows.Clear()
		flagDelete = 0

		' Reads the tools granted to the user in USAUserPower for the chosen subject and division,
		' plus the selected option when the option combo is enabled; a non-empty toollist is
		' excluded with NOT IN.
		If cboOption.Enabled = True Then
			'Tool UnLocking
			If gLoginUserPowerId <> 1 Then
				If (toollist = "") Then
					'RALLEREL-92
					stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
						"                        From USAUserPower" & vbCrLf & _
						"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
				Else
					'RALLEREL-92
					stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
						"                        From USAUserPower" & vbCrLf & _
						"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & toollist & ") )"

				End If
				If transObj Is Nothing Then
					dtUserLck = getDataTable(stSql, conSchool, Nothing)
				Else
					dtUserLck = getDataTable(stSql, conSchool, transObj)
				End If
			End If

		Else
			' Same as above but without the SubjectId condition, because no option applies.
			If gLoginUserPowerId <> 1 Then
				If (toollist = "") Then
					'RALLEREL-92
					stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
							"                        From USAUserPower" & vbCrLf & _
							"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
				Else
					'RALLEREL-92
					stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
							"                        From USAUserPower" & vbCrLf & _
							"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & ") And USAUserPower.ToolId Not in (" & toollist & ") )"
				End If
				If transObj Is Nothing Then
					dtUserLck = getDataTable(stSql, conSchool, Nothing)
				Else
					dtUserLck = getDataTable(stSql, conSchool, transObj)
				End If
			End If
			'End Tool 
		End If

		' Builds Tool as a comma list of the granted ToolIds, in the same way toollist was built.
		If dtUserLck.Rows.Count > 0 Then
			For toolpwr As Integer = 0 To dtUserLck.Rows.Count - 1
				If Not IsDBNull(dtUserLck.Rows(toolpwr).Item("ToolId")) Then
					Tool = Tool + dtUserLck.Rows(toolpwr).Item("ToolId").ToString()
					Tool = Tool + If((toolpwr < dtUserLck.Rows.Count - 1), ",", String.Empty)
				End If
			Next
		End If

		' statusTool keeps this first list, from which locked tools were excluded. The state below
		' is reset, and Tool is rebuilt without that exclusion.
		statusTool = Tool

		' An empty filter is passed when no granted ToolId was found, which is also the case for
		' gLoginUserPowerId 1, since dtUserLck was cleared and not refilled.
		If Tool = "" Then
			dtToolLck = getCourseSubjectTrialTools(transObj, "") 'Tools which are unlocked
		Else
			dtToolLck = getCourseSubjectTrialTools(transObj, Tool) 'Tools which are unlocked
		End If

		' Second pass with the same reset and the same USAUserPower queries, but without NOT IN on
		' locked tools, so Tool now lists every granted ToolId, locked or not.
		dtUserLck.Clear()
		dtToolLck.Clear()
		Tool = ""
		dtcolCount.Columns.Clear()
		dtcolCount.Columns.Add("ColIndex")
		dtcolCount.Rows.Clear()
		flagDelete = 0

		If cboOption.Enabled = True Then
			'Tool UnLocking
			If gLoginUserPowerId <> 1 Then
				'RALLEREL-92
				stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
						"                        From USAUserPower" & vbCrLf & _
						"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.SubjectId) = " & cboOption.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
				If transObj Is Nothing Then
					dtUserLck = getDataTable(stSql, conSchool, Nothing)
				Else
					dtUserLck = getDataTable(stSql, conSchool, transObj)
				End If
			End If
		Else
			If gLoginUserPowerId <> 1 Then
				'RALLEREL-92
				stSql = "Select DISTINCT USAUserPower.UserId, USAUserPower.CourseSubjectId, USAUserPower.DivisionId, USAUserPower.SubjectId, USAUserPower.ToolId" & vbCrLf & _
						"                        From USAUserPower" & vbCrLf & _
						"                        Where (((USAUserPower.UserId) = " & gLoginUserId & ") And ((USAUserPower.CourseSubjectId) = " & cboSubject.SelectedValue & ") And ((USAUserPower.DivisionId) = " & cboDivision.SelectedValue & "))"
				If transObj Is Nothing Then
					dtUserLck = getDataTable(stSql, conSchool, Nothing)
				Else
					dtUserLck = getDataTable(stSql, conSchool, transObj)
				End If
			End If
			'End Tool 
		End If

		If dtUserLck.Rows.Count > 0 Then
			For toolpwr As Integer = 0 To dtUserLck.Rows.Count - 1
				If Not IsDBNull(dtUserLck.Rows(toolpwr).Item("ToolId")) Then
					Tool = Tool + dtUserLck.Rows(toolpwr).Item("ToolId").ToString()
					Tool = Tool + If((toolpwr < dtUserLck.Rows.Count - 1), ",", String.Empty)
				End If
			Next
		End If

		' This dtToolLck is the one the Delete button and the grid layout below rely on.
		If Tool = "" Then
			dtToolLck = getCourseSubjectTrialTools(transObj, "") 'Tools which are unlocked
		Else
			dtToolLck = getCourseSubjectTrialTools(transObj, Tool) 'Tools which are unlocked
		End If

		' The unfiltered tool list fixes the grid's tool columns; its row count is compared with
		' dtToolLck to see whether every tool is open to the user.
		dtCourseSubjectToolsAll = getCourseSubjectTrialTools(transObj, "")
		If gLoginUserPowerId <> 1 Then
			' Delete follows the action permission only when the two counts match; for
			' gLoginUserPowerId 1 the button is not touched here.
			If dtToolLck.Rows.Count = dtCourseSubjectToolsAll.Rows.Count Then
				btnDelete.Enabled = isActionAvailable(cnstFormCaption, gEnumAction.DeleteAction)
			Else
				btnDelete.Enabled = False
			End If
		End If

		' arrColIndex collects grid column indexes whose sorting is disabled. hshTable maps each
		' CourseSubjectTrialToolId, plus the key -1L for the Grand Total column, to its grid
		' column index.
		arrColIndex = New List(Of Integer)
		hshTable = New Hashtable
		ComboCell = New DataGridViewComboBoxCell
		arrColIndex.Clear()
		colGradeIndexList.Clear()
		htdesList.Clear()
		' getGrade runs here, before dt's default view is read for the grade choices.
		getGrade(transObj)
		' Equal counts mean every tool is open to this user, so all tool cells stay editable;
		' otherwise the Else branch marks each student's tool cell read-only unless its tool is in
		' dtToolLck.
		If dtToolLck.Rows.Count = dtCourseSubjectToolsAll.Rows.Count Then	
			' No grid is built when the trial has no tools; the previous grid is then left as it
			' was.
			If dtCourseSubjectToolsAll.Rows.Count > 0 Then
				With dgvToolMarkEntry
					.Columns.Clear()
					' The five fixed columns are indexes 0 to 4; TrialEntryDetId, AdmissionNo and
					' Attendance are hidden, and Class No., Name and Attendance are frozen, so
					' they stay in place on horizontal scroll.
					uDgdfillHeader(dgvToolMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})
					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, {2, 3})
					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {4, 1})
					.Columns(0).ReadOnly = True
					.Columns(1).ReadOnly = True
					.Columns(2).ReadOnly = True
					.Columns(3).ReadOnly = True
					.Columns(4).ReadOnly = False
					.Columns(0).Visible = False
					.Columns(2).Visible = False
					.Columns(1).Width = 70
					.Columns(3).Width = 250
					.Columns(4).Visible = False
					.Columns(1).Frozen = True
					.Columns(3).Frozen = True
					.Columns(4).Frozen = True
					.ShowCellToolTips = False
					colIndex = 4 ' varibale intialised to four because of first four standard column 
					' Rows 0 and 1 are hidden helper rows: row 0 holds each tool's
					' CourseSubjectTrialToolId and -1 for Grand Total, and row 1 holds 0 per tool
					' and txtMaxMark.Text for Grand Total. Students start at row 2.
					.Rows.Add(2)
					maxList.Clear()
					Dim dtfinalTools As DataTable = New DataTable
					' The grade choices are the distinct GradeId/GradeName pairs of dt's default
					' view, plus a "--SELECT--" row with GradeId -99999. That row is the value
					' given to cells without a grade, and sorting by GradeId puts it first
					' whenever the real ids are larger.
					dtfinalTools = dt.DefaultView.ToTable(True, "GradeId", "GradeName")
					dtfinalTools.Rows.Add()
					dtfinalTools.Rows(dtfinalTools.Rows.Count - 1)("GradeId") = -99999L
					dtfinalTools.Rows(dtfinalTools.Rows.Count - 1)("GradeName") = "--SELECT--"
					Dim dv As DataView = New DataView(dtfinalTools)
					dv.Sort = "GradeId,GradeName"
					dtfinalTools = dv.ToTable()

					' Each tool adds one combo column. With three tools, colIndex takes 5, 6 and
					' 7, so Grand Total lands at 8, Percentage at 9, GradeId at 10, Over All Grade
					' at 11 and Description at 12.
					For i = 0 To dtCourseSubjectToolsAll.Rows.Count - 1
						'adding tool column header name
						colIndex += 1
						Dim toolIndex As New DataGridViewComboBoxColumn
						toolIndex.DataSource = Nothing

						toolIndex.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
						toolIndex.HeaderText = dtCourseSubjectToolsAll.Rows(i)("ToolName").ToString()
						toolIndex.Name = dtCourseSubjectToolsAll.Rows(i)("ToolName").ToString()
						toolIndex.MaxDropDownItems = 10
						toolIndex.DataPropertyName = "GradeId"
						toolIndex.DisplayMember = "GradeName"
						toolIndex.ValueMember = "GradeId"
						' Each column gets its own copy of the grade table as its data source.
						toolIndex.DataSource = dtfinalTools.Copy()
						toolIndex.DisplayIndex = colIndex
						.Columns.Add(toolIndex)
						.Rows(0).Cells(colIndex).Value = dtCourseSubjectToolsAll.Rows(i)("CourseSubjectTrialToolId")
						.Rows(1).Cells(colIndex).Value = 0
						.Columns(colIndex).Width = 100
						arrColIndex.Add(colIndex)
						'holding equivalent tool id with column Id in hash table
						hshTable.Add(dtCourseSubjectToolsAll.Rows(i)("CourseSubjectTrialToolId"), colIndex)
					Next
					.Rows(1).Visible = False
					.Rows(0).Visible = False

					' -1L is the key each student row uses to find the Grand Total column;
					' Percentage, GradeId and Over All Grade then sit at offsets +1, +2 and +3
					' from it.
					hshTable.Add(-1L, colIndex + 1)
					.Columns.Add("Col" & colIndex + 1, "Grand Total")
					.Columns.Add("Col" & colIndex + 2, "Percentage")
					.Columns.Add("Col" & colIndex + 3, "GradeId")
					.Columns.Add("Col" & colIndex + 4, "Over All Grade")
					'Added button column
					Dim btndesc As New DataGridViewButtonColumn With {
						.HeaderText = "Description",
						.Text = "...",
						.UseColumnTextForButtonValue = True,
						.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells,
						.FlatStyle = FlatStyle.Standard
					}
					With btndesc
						.CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
						.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
						' The display position matches the physical index colIndex + 5, right
						' after Over All Grade.
						.DisplayIndex = colIndex + 5
					End With
					.Columns.Add(btndesc)

					.Rows(0).Cells(colIndex + 1).Value = -1L
					.Rows(1).Cells(colIndex + 1).Value = txtMaxMark.Text
					.Columns(colIndex + 1).Visible = False
					.Columns(colIndex + 2).Visible = False
					.Columns(colIndex + 3).Visible = False
					.Columns(colIndex + 4).Width = 100
					.Columns(colIndex + 5).Width = 100
					arrColIndex.Add(colIndex + 1)
					arrColIndex.Add(colIndex + 2)
					arrColIndex.Add(colIndex + 3)
					arrColIndex.Add(colIndex + 4)  'Over All Grade
					arrColIndex.Add(colIndex + 5)  'Description

					.Columns(colIndex + 1).ReadOnly = True
					.Columns(colIndex + 2).ReadOnly = True
					.Columns(colIndex + 3).ReadOnly = True
					.Columns(colIndex + 4).ReadOnly = True
					.Columns(colIndex + 5).ReadOnly = False

					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})

					' Sorting is turned off on every column, so the hidden helper rows 0 and 1
					' keep their positions above the students.
					udgdColumnNotSortable(dgvToolMarkEntry, {0, 2, 3, 1, 4})
					udgdColumnNotSortable(dgvToolMarkEntry, arrColIndex.ToArray()) 'it will disable column sorting

					Dim colindexexcludingdefaultColumns As Integer = 0
					' Walks the tool columns 5 through colIndex and makes each one editable.
					For count As Integer = 5 To colIndex
						colindexexcludingdefaultColumns = colindexexcludingdefaultColumns + 1
						.Columns(4 + colindexexcludingdefaultColumns).ReadOnly = False
					Next

					'adding rows
					Dim dataRows As DataRow()
					Dim dtCurrentTrialEntryDet As New DataTable
					' Student i goes to grid row i + 2, below the two hidden rows.
					For i = 0 To dtStudentList.Rows.Count - 1
						.Rows.Add()
						.Rows(i + 2).Cells(2).Value = dtStudentList.Rows(i)("AdmissionNo")
						.Rows(i + 2).Cells(1).Value = dtStudentList.Rows(i)("ClassNo")
						.Rows(i + 2).Cells(3).Value = dtStudentList.Rows(i)("Name")
						' AdmissionNo is compared as a number. All rows found for the student are
						' copied into dtCurrentTrialEntryDet for the per-tool lookup, while
						' TrialEntryDetId, the overall grade and Description come from the first
						' row only.
						dataRows = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i)("AdmissionNo"))
						If dataRows.Count > 0 Then
							.Rows(i + 2).Cells(0).Value = dataRows(0)("TrialEntryDetId")
							' Attendance is set to "P" whether or not the student has saved marks.
							.Rows(i + 2).Cells(4).Value = "P"
							colindexexcludingdefaultColumns = 0
							For count As Integer = 5 To colIndex
								colindexexcludingdefaultColumns = colindexexcludingdefaultColumns + 1
								dgvToolMarkEntry.Rows(i + 2).Cells(4 + colindexexcludingdefaultColumns).ReadOnly = False
							Next

							dtCurrentTrialEntryDet = dtToolMarkList.Clone()
							For Each r As DataRow In dataRows
								dtCurrentTrialEntryDet.ImportRow(r)
							Next

							' For each tool, hshTable gives the column; the student's ToolGradeId
							' goes into the combo, or -99999 ("--SELECT--") when the tool has no
							' row or its grade is NULL.
							For j As Integer = 0 To dtCourseSubjectToolsAll.Rows.Count - 1
								' hshTable returns Object, and Option Strict Off lets it convert
								' to Integer here without a cast.
								cellColIndex = hshTable(dtCourseSubjectToolsAll.Rows(j)("CourseSubjectTrialToolId")) 'cellColIndex is equal to column number 
								Dim datarowCurrentStudent() As DataRow = dtCurrentTrialEntryDet.Select("CourseSubjectTrialToolId=" & dtCourseSubjectToolsAll.Rows(j)("CourseSubjectTrialToolId"))
								ComboCell = dgvToolMarkEntry.Rows(i + 2).Cells(cellColIndex)
								If datarowCurrentStudent.Count > 0 Then
									If datarowCurrentStudent(0)("ToolGradeId") Is DBNull.Value Then
										GradeId = -99999
									Else
										GradeId = datarowCurrentStudent(0)("ToolGradeId")
									End If
									ComboCell.Value = GradeId
								Else
									ComboCell.Value = -99999
								End If
								.Rows(i + 2).Cells(cellColIndex).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
							Next
							' Grand Total and Percentage are left empty; GradeId and GradeName
							' fill the hidden grade id column and Over All Grade.
							cellColIndex = hshTable(-1L)
							.Rows(i + 2).Cells(cellColIndex).Value = Nothing
							.Rows(i + 2).Cells(cellColIndex + 1).Value = Nothing
							.Rows(i + 2).Cells(cellColIndex + 2).Value = dataRows(0)("GradeId")
							.Rows(i + 2).Cells(cellColIndex + 3).Value = dataRows(0)("GradeName")

							' A non-empty Description is stored in htdesList under the admission
							' number as Long. Hashtable.Add throws on a repeated key, so
							' dtStudentList must not list the same student with a description
							' twice.
							lngStudentCode = dtStudentList.Rows(i)("AdmissionNo")

							If dataRows(0)("Description").ToString() <> "" Then
								htdesList.Add(lngStudentCode, dataRows(0)("Description"))
							End If
						Else
							.Rows(i + 2).Cells(4).Value = "P"
							' A student with no saved entry gets TrialEntryDetId -1L and
							' "--SELECT--" in every tool column.
							.Rows(i + 2).Cells(0).Value = -1L
							For cellIndex As Integer = 5 To colIndex
								.Rows(i + 2).Cells(cellIndex).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
								ComboCell = dgvToolMarkEntry.Rows(i + 2).Cells(cellIndex)
								ComboCell.Value = -99999
							Next
						End If
					Next
					' getStaffDetails runs once all student rows are in place, on the same
					' transObj.
					getStaffDetails(transObj)
					.ClearSelection()
					' Selects the first tool cell of the first student; this needs at least one
					' student, because row 2 does not exist otherwise.
					.Rows(2).Cells(5).Selected = True
					.Focus()

					' Fixed and summary columns alternate between white on even rows and a second
					' tint on odd rows, while columns 4 to colIndex and the Description column
					' always get one shared tint; with colIndex 7 that covers columns 4 to 7 and
					' 12.
					For i = 2 To .Rows.Count - 1
						If i Mod 2 = 0 Then
							For j = 0 To dgvToolMarkEntry.Columns.Count - 1
								If (j < 4 Or j > (colIndex)) And j <> (colIndex + 5) Then
									dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.White
								Else
									dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
									If j = (colIndex + 5) Then 'Description
										Dim stdAdmissionNo As Long
										' The admission number is read back from hidden column 2
										' as Long, so it matches the Long keys stored in
										' htdesList, and a stored description gives the button
										' cell a third tint.
										stdAdmissionNo = dgvToolMarkEntry.Rows(i).Cells(2).Value
										If htdesList.Contains(stdAdmissionNo) Then
											dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)

										End If
									End If
								End If
							Next
						Else
							For j = 0 To dgvToolMarkEntry.Columns.Count - 1
								If (j < 4 Or j > (colIndex)) And j <> (colIndex + 5) Then
									dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
								Else
									dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
									If j = (colIndex + 5) Then 'Description
										Dim stdAdmissionNo As Long
										stdAdmissionNo = dgvToolMarkEntry.Rows(i).Cells(2).Value
										If htdesList.Contains(stdAdmissionNo) Then
											dgvToolMarkEntry.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
										End If
									End If
								End If
							Next
						End If
					Next
					' flagDelete goes back to 1 only after the grid is complete.
					flagDelete = 1
					SetSelectionColor(2)
					.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
					.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				End With
			End If
		Else
			If dtCourseSubjectToolsAll.Rows.Count > 0 Then
				With dgvToolMarkEntry
					' Builds the same fixed columns, helper rows, grade list and trailing columns
					' as the branch above; only the per-tool editing rules differ.
					.Columns.Clear()
					uDgdfillHeader(dgvToolMarkEntry, {"TrialEntryDetId", "Class No.", "AdmissionNo", "Name", "Attendance"})
					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleLeft, {2, 3})
					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {4, 1})
					.Columns(0).ReadOnly = True
					.Columns(1).ReadOnly = True
					.Columns(2).ReadOnly = True
					.Columns(3).ReadOnly = True
					.Columns(4).ReadOnly = False
					.Columns(0).Visible = False
					.Columns(2).Visible = False
					.Columns(1).Width = 70
					.Columns(3).Width = 250
					.Columns(4).Visible = False
					.Columns(1).Frozen = True
					.Columns(3).Frozen = True
					.Columns(4).Frozen = True
					.ShowCellToolTips = False
					colIndex = 4 ' varibale intialised to four because of first four standard column
					.Rows.Add(2)
					maxList.Clear()
					Dim dtfinalTools As DataTable = New DataTable
					dtfinalTools = dt.DefaultView.ToTable(True, "GradeId", "GradeName")
					dtfinalTools.Rows.Add()
					dtfinalTools.Rows(dtfinalTools.Rows.Count - 1)("GradeId") = -99999L
					dtfinalTools.Rows(dtfinalTools.Rows.Count - 1)("GradeName") = "--SELECT--"
					Dim dv As DataView = New DataView(dtfinalTools)
					dv.Sort = "GradeId,GradeName"
					dtfinalTools = dv.ToTable()

					For i = 0 To dtCourseSubjectToolsAll.Rows.Count - 1
						'adding tool column header name
						colIndex += 1
						Dim toolIndex As New DataGridViewComboBoxColumn
						toolIndex.DataSource = Nothing

						toolIndex.DisplayStyle = DataGridViewComboBoxDisplayStyle.ComboBox
						toolIndex.HeaderText = dtCourseSubjectToolsAll.Rows(i)("ToolName").ToString()
						toolIndex.Name = dtCourseSubjectToolsAll.Rows(i)("ToolName").ToString()
						toolIndex.MaxDropDownItems = 10
						toolIndex.DataPropertyName = "GradeId"
						toolIndex.DisplayMember = "GradeName"
						toolIndex.ValueMember = "GradeId"
						toolIndex.DataSource = dtfinalTools.Copy()
						toolIndex.DisplayIndex = colIndex
						.Columns.Add(toolIndex)
						' A tool found in dtToolLck records its column index in dtcolCount, and
						' those indexes mark the tool columns this user may edit.
						If dtToolLck.Select("CourseSubjectTrialToolId=" & dtCourseSubjectToolsAll.Rows(i)("CourseSubjectTrialToolId")).Count > 0 Then
							dtcolCount.Rows.Add(colIndex)
						End If
						.Rows(0).Cells(colIndex).Value = dtCourseSubjectToolsAll.Rows(i)("CourseSubjectTrialToolId")
						.Rows(1).Cells(colIndex).Value = 0
						.Columns(colIndex).Width = 100
						arrColIndex.Add(colIndex)
						'holding equivalent tool id with column Id in hash table
						hshTable.Add(dtCourseSubjectToolsAll.Rows(i)("CourseSubjectTrialToolId"), colIndex)
					Next
					.Rows(1).Visible = False
					.Rows(0).Visible = False

					' Same Grand Total key and trailing columns as in the first branch.
					hshTable.Add(-1L, colIndex + 1)
					.Columns.Add("Col" & colIndex + 1, "Grand Total")
					.Columns.Add("Col" & colIndex + 2, "Percentage")
					.Columns.Add("Col" & colIndex + 3, "GradeId")
					.Columns.Add("Col" & colIndex + 4, "Over All Grade")
					'Added button column
					Dim btndesc As New DataGridViewButtonColumn With {
						.HeaderText = "Description",
						.Text = "...",
						.UseColumnTextForButtonValue = True,
						.AutoSizeMode = DataGridViewAutoSizeColumnMode.DisplayedCells,
						.FlatStyle = FlatStyle.Standard
					}
					With btndesc
						.CellTemplate.Style.Font = New Font("Microsoft Sans Serif", 10, FontStyle.Bold)
						.CellTemplate.Style.Alignment = DataGridViewContentAlignment.MiddleCenter
						.DisplayIndex = colIndex + 5
					End With
					.Columns.Add(btndesc)

					.Rows(0).Cells(colIndex + 1).Value = -1L
					.Rows(1).Cells(colIndex + 1).Value = txtMaxMark.Text
					.Columns(colIndex + 1).Visible = False
					.Columns(colIndex + 2).Visible = False
					.Columns(colIndex + 3).Visible = False
					.Columns(colIndex + 4).Width = 100
					.Columns(colIndex + 5).Width = 100
					arrColIndex.Add(colIndex + 1)
					arrColIndex.Add(colIndex + 2)
					arrColIndex.Add(colIndex + 3)
					arrColIndex.Add(colIndex + 4)  'Over All Grade
					arrColIndex.Add(colIndex + 5)  'Description

					.Columns(colIndex + 1).ReadOnly = True
					.Columns(colIndex + 2).ReadOnly = True
					.Columns(colIndex + 3).ReadOnly = True
					.Columns(colIndex + 4).ReadOnly = True
					.Columns(colIndex + 5).ReadOnly = False

					udgdColumnAlign(dgvToolMarkEntry, DataGridViewContentAlignment.MiddleCenter, {colIndex + 1, colIndex + 2, colIndex + 3, colIndex + 4, colIndex + 5})

					udgdColumnNotSortable(dgvToolMarkEntry, {0, 2, 3, 1, 4})
					udgdColumnNotSortable(dgvToolMarkEntry, arrColIndex.ToArray()) 'it will disable column sorting

					Dim colindexexcludingdefaultColumns As Integer = 0
					For count As Integer = 5 To colIndex
						colindexexcludingdefaultColumns = colindexexcludingdefaultColumns + 1
						If dtcolCount.Select("colIndex=" & 4 + colindexexcludingdefaultColumns).Count > 0 Then
							.Columns(4 + colindexexcludingdefaultColumns).ReadOnly = False
						Else
							.Columns(4 + colindexexcludingdefaultColumns).ReadOnly = True
						End If
						.Columns(4 + colindexexcludingdefaultColumns).ReadOnly = False
					Next

					'adding rows
					Dim dataRows As DataRow()
					Dim dtCurrentTrialEntryDet As New DataTable
					For i = 0 To dtStudentList.Rows.Count - 1
						.Rows.Add()
						.Rows(i + 2).Cells(2).Value = dtStudentList.Rows(i)("AdmissionNo")
						.Rows(i + 2).Cells(1).Value = dtStudentList.Rows(i)("ClassNo")
						.Rows(i + 2).Cells(3).Value = dtStudentList.Rows(i)("Name")
						dataRows = dtToolMarkList.Select("AdmissionNo=" & dtStudentList.Rows(i)("AdmissionNo"))
						If dataRows.Count > 0 Then
							.Rows(i + 2).Cells(0).Value = dataRows(0)("TrialEntryDetId")
							.Rows(i + 2).Cells(4).Value = "P"
							colindexexcludingdefaultColumns = 0
							For count As Integer = 5 To colIndex
								colindexexcludingdefaultColumns = colindexexcludingdefaultColumns + 1
								' Each tool cell of a student with saved marks is editable only
								' when its column index is listed in dtcolCount.
								If dtcolCount.Select("colIndex=" & 4 + colindexexcludingdefaultColumns).Count > 0 Then
									dgvToolMarkEntry.Rows(i + 2).Cells(4 + colindexexcludingdefaultColumns).ReadOnly = False
								Else
									dgvToolMarkEntry.Rows(i + 2).Cells(4 + colindexexcludingdefaultColumns).ReadOnly = True
								End If
							Next

							dtCurrentTrialEntryDet = dtToolMarkList.Clone()
							For Each r As DataRow In dataRows
								dtCurrentTrialEntryDet.ImportRow(r)
							Next

							For j As Integer = 0 To dtCourseSubjectToolsAll.Rows.Count - 1
								cellColIndex = hshTable(dtCourseSubjectToolsAll.Rows(j)("CourseSubjectTrialToolId")) 'cellColIndex is equal to column number 
								Dim datarowCurrentStudent() As DataRow = dtCurrentTrialEntryDet.Select("CourseSubjectTrialToolId=" & dtCourseSubjectToolsAll.Rows(j)("CourseSubjectTrialToolId"))
								ComboCell = dgvToolMarkEntry.Rows(i + 2).Cells(cellColIndex)
								If datarowCurrentStudent.Count > 0 Then
									If datarowCurrentStudent(0)("ToolGradeId") Is DBNull.Value Then
										GradeId = -99999
									Else
										GradeId = datarowCurrentStudent(0)("ToolGradeId")
									End If
									ComboCell.Value = GradeId
								Else
									ComboCell.Value = -99999
								End If
								' Per cell, the combo stays editable only for tools present in
								' dtToolLck; other tools show their saved grade read-only.
								If dtToolLck.Select("CourseSubjectTrialToolId=" & dtCourseSubjectToolsAll.Rows(j)("CourseSubjectTrialToolId")).Count > 0 Then
									ComboCell.ReadOnly = False
								Else
									ComboCell.ReadOnly = True
								End If

								.Rows(i + 2).Cells(cellColIndex).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
							Next
							cellColIndex = hshTable(-1L)
							.Rows(i + 2).Cells(cellColIndex).Value = Nothing
							.Rows(i + 2).Cells(cellColIndex + 1).Value = Nothing
							.Rows(i + 2).Cells(cellColIndex + 2).Value = dataRows(0)("GradeId")
							.Rows(i + 2).Cells(cellColIndex + 3).Value = dataRows(0)("GradeName")

							' Same Description bookkeeping as above, so the repeated-key rule for
							' htdesList applies here too.
							lngStudentCode = dtStudentList.Rows(i)("AdmissionNo")
							If dataRows(0)("Description").ToString() <> "" Then
								htdesList.Add(lngStudentCode, dataRows(0)("Description"))
							End If
						Else
							.Rows(i + 2).Cells(4).Value = "P"
							.Rows(i + 2).Cells(0).Value = -1L
							For cellIndex As Integer = 5 To colIndex
								.Rows(i + 2).Cells(cellIndex).Style.Alignment = DataGridViewContentAlignment.MiddleLeft
								ComboCell = dgvToolMarkEntry.Rows(i + 2).Cells(cellIndex)
								ComboCell.Value = -99999
								' A student without saved marks gets the same per-column rule
								' through dtcolCount, with every combo starting at "--SELECT--".
								If dtcolCount.Select("colIndex=" & cellIndex).Count > 0 Then
									ComboCell.ReadOnly = False
								Else
									ComboCell.ReadOnly = True
								End If

							Next
						End If
					Next
					' Selection and focus need at least one student row, as in the first branch.
					getStaffDetails(transObj)
					.ClearSelection()
					.Rows(2).Cells(5).Selected = True
					.Focus()

					' Same row striping and Description highlighting as in the first branch, keyed
					' on the same colIndex offsets.
					For i = 2 To .Rows.Count - 1
						If i Mod 2 = 0 Then
							For j = 0 To dgvToolMarkEntry.Columns.Count - 1
								If (j < 4 Or j > (colIndex)) And j <> (colIndex + 5) Then
									.Rows(i).Cells(j).Style.BackColor = Color.White
								Else
									.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
									If j = (colIndex + 5) Then 'Description
										Dim stdAdmissionNo As Long
										stdAdmissionNo = .Rows(i).Cells(2).Value
										If htdesList.Contains(stdAdmissionNo) Then
											.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
										End If
									End If
								End If
							Next
						Else
							For j = 0 To dgvToolMarkEntry.Columns.Count - 1
								If (j < 4 Or j > (colIndex)) And j <> (colIndex + 5) Then
									.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(234, 239, 238)
								Else
									.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(251, 240, 230)
									If j = (colIndex + 5) Then 'Description
										Dim stdAdmissionNo As Long
										stdAdmissionNo = .Rows(i).Cells(2).Value
										If htdesList.Contains(stdAdmissionNo) Then
											.Rows(i).Cells(j).Style.BackColor = Color.FromArgb(185, 173, 220)
										End If
									End If
								End If
							Next
						End If
					Next
					' As in the first branch, flagDelete returns to 1 only once this grid is
					' complete.
					flagDelete = 1
					SetSelectionColor(2)
					.ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.AutoSize
					.ColumnHeadersDefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
				End With
			End If
		End If
	End Sub

End Class
