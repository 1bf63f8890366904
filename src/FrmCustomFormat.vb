' Edits the custom SMS message formats for one report. Each format is kept as a header row in
' CustomSMSFormat (FormatId, FormatName, RptName) and as ordered detail rows in CustomSMSFormatDet
' (FormatId, ContentsId, Contents, SlOrder). The user ticks items in chkContents, moves them into
' chkSelectedContents, orders them with up and down, and types the free text for each text item
' into txtFormat1 to txtFormat8; saving writes the header and one detail row per selected item in
' list order. The fields formtID, editMode and gSelCustomFormatID are shared by the load, save and
' delete paths and decide whether the form shows an existing format or a blank new one.
' rptFormName and gSelCustomFormatID are read by the combo query and selection during Load, so a
' caller sets them before the form is shown.
Imports System.Data.OleDb
Public Class FrmCustomFormat
    ''' <summary>
    ''' Caption passed to changeMode and shown in the delete confirmation.
    ''' </summary>
    Private Const cnstFrmCaption As String = "Format Settings"
    ''' <summary>
    ''' formtID holds the FormatId of the format now on screen, or -1 in new mode; formatId is the
    ''' id used while writing detail rows in saveCustomFormat.
    ''' </summary>
    Private formatId As Long, formtID As Long, listIndex As Integer
    ''' <summary>
    ''' editMode keeps what changeMode returns: refreshForm and the combo handler pass True when an
    ''' existing format is loaded, refreshFormNew passes False; isExistingRecord and isDeletable
    ''' branch on it. cnt holds the detail row count of the last loaded format.
    ''' </summary>
    Dim editMode As Boolean, commonformatText As String, messageId As Long, rowIndex As Integer, cnt As Integer
    ''' <summary>
    ''' Id of the format to open on load or refresh; -1 and -99999 both mean none, which sends
    ''' refreshForm into new mode. saveCustomFormat sets it to the saved id, and deleting the
    ''' matching format resets it to -1.
    ''' </summary>
    Public gSelCustomFormatID As Integer, arrContents As ArrayList = New ArrayList
    ''' <summary>
    ''' Backing table for the available contents list: eight fixed text rows from fillDataTable plus
    ''' any rows getContents appends.
    ''' </summary>
    Dim dt As DataTable = New DataTable

    ''' <summary>
    ''' Content ids stored in CustomSMSFormatDet.ContentsId. showCustomContent tests the literal
    ''' numbers 1 to 11 and 30 to 36 rather than these constants, so a change here must be made
    ''' there too. Ids 1 to 8 are text items whose typed text is saved in Contents; the rest store
    ''' only the id.
    ''' </summary>
    Public Const cnstText1Id As Byte = 1
    Public Const cnstContentTextId As Byte = 2
    Public Const cnstText2Id As Byte = 3
    Public Const cnstText3Id As Byte = 4
    Public Const cnstText4Id As Byte = 5
    Public Const cnstText5Id As Byte = 6
    Public Const cnstText6Id As Byte = 7
    Public Const cnstText7Id As Byte = 8
    Public Const cnstGuardianId As Byte = 9
    Public Const cnstStudentId As Byte = 10
    Public Const cnstScoreSheetId As Byte = 11

    ''' <summary>
    ''' Score sheet content ids, kept in their own range from 30 so they do not meet the text and
    ''' name ids above.
    ''' </summary>
    Public Const cnstDivisionId As Byte = 30
    Public Const cnstTermId As Byte = 31
    Public Const cnstEvaluationId As Byte = 32
    Public Const cnstSubjectId As Byte = 33
    Public Const cnstSubjectTotalId As Byte = 34
    Public Const cnstSubjectPerId As Byte = 35
    Public Const cnstSubjectGradeId As Byte = 36

    ''' <summary>
    ''' Display names shown in both lists. saveCustomFormat, isSavable, SmsFormat and
    ''' showCustomContent identify items by comparing list text with these strings, so each must
    ''' stay distinct and match the list entries exactly.
    ''' </summary>
    Public Const cnstText1 As String = "Text 1"
    Public Const cnstContentText As String = "Content"
    Public Const cnstText2 As String = "Text 2"
    Public Const cnstText3 As String = "Text 3"
    Public Const cnstText4 As String = "Text 4"
    Public Const cnstText5 As String = "Text 5"
    Public Const cnstText6 As String = "Text 6"
    Public Const cnstText7 As String = "Text 7"
    Public Const cnstGuardian As String = "Guardian Name"
    Public Const cnstStudent As String = "Student Name"
    Public Const cnstScoreSheet As String = "ScoreSheet"

    Public Const cnstDivision As String = "Division"
    Public Const cnstTerm As String = "Term"
    Public Const cnstEvaluation As String = "Evaluation"
    Public Const cnstSubject As String = "Subject"
    Public Const cnstSubjectTotal As String = "Subject Total"
    Public Const cnstSubjectPer As String = "Subject Percentage"
    Public Const cnstSubjectGrade As String = "Subject Grade"
    ''' <summary>
    ''' Report name that scopes the formats: the combo lists only formats whose RptName equals it,
    ''' and saving writes it back to the header.
    ''' </summary>
    Public rptFormName As String
    ''' <summary>
    ''' myValue is the format name taken from the combo text when saving; it feeds the header's
    ''' FormatName and the name part of the existence checks.
    ''' </summary>
    Private myValue As String, dtTempAvailableContents As DataTable = New DataTable, dtTempSelectedContents As DataTable = New DataTable

    ''' <summary>
    ''' fillDataTable This subroutine is used fill data table
    ''' </summary>
    Private Sub fillDataTable()
        ' Clears both columns and rows so repeated calls start from an empty schema; adding an Id
        ' or Name column a second time would otherwise throw a duplicate name error.
        dt.Columns.Clear()
        dt.Rows.Clear()
        dt.Columns.Add("Id")
        dt.Columns.Add("Name")
        ' Creates eight blank rows, indices 0 to 7, which the assignments below fill; this row
        ' order is the order shown in chkContents: Text 1, Content, then Text 2 to Text 7.
        For i = 0 To 7
            dt.Rows.Add()
        Next
        dt.Rows(0)("Id") = cnstText1Id
        dt.Rows(1)("Id") = cnstContentTextId
        dt.Rows(2)("Id") = cnstText2Id
        dt.Rows(3)("Id") = cnstText3Id
        dt.Rows(4)("Id") = cnstText4Id
        dt.Rows(5)("Id") = cnstText5Id
        dt.Rows(6)("Id") = cnstText6Id
        dt.Rows(7)("Id") = cnstText7Id

        dt.Rows(0)("Name") = cnstText1
        dt.Rows(1)("Name") = cnstContentText
        dt.Rows(2)("Name") = cnstText2
        dt.Rows(3)("Name") = cnstText3
        dt.Rows(4)("Name") = cnstText4
        dt.Rows(5)("Name") = cnstText5
        dt.Rows(6)("Name") = cnstText6
        dt.Rows(7)("Name") = cnstText7
    End Sub
    ''' <summary>
    ''' getContents This subroutine is used to get content
    ''' </summary>
    Public Sub getContents(arrId As ArrayList, arrName As ArrayList)
        ' The binding is removed before Items.Clear, since a list control bound through DataSource
        ' does not allow its Items to be changed directly.
        chkContents.DataSource = Nothing
        chkContents.Items.Clear()
        ' Rebuilds the eight fixed rows, so the list always starts with the text items whatever
        ' was loaded before.
        fillDataTable()
        ' Appends caller-supplied contents after the fixed rows. arrId and arrName are read by the
        ' same index, so arrName needs at least as many entries as arrId. Example: two ids with
        ' names Student Name and Guardian Name give ten rows and ten list items.
        For i = 0 To arrId.Count - 1
            dt.Rows.Add()
            dt.Rows(dt.Rows.Count - 1)("Id") = arrId(i)
            dt.Rows(dt.Rows.Count - 1)("Name") = arrName(i)
        Next
        ' Only names go into the list; ids stay in dt, and the rest of the form maps items back to
        ' ids by their text, not through dt.
        For i = 0 To dt.Rows.Count - 1
            chkContents.Items.Add(dt.Rows(i)("Name"))
        Next
    End Sub
    ''' <summary>
    ''' init
    ''' </summary>
    Private Sub init()
        ' Runs once from Load: applies the window title and icon, then loads the formats and shows
        ' either the preselected one or a blank new format.
        initForm()
        refreshForm()
    End Sub
    ''' <summary>
    ''' initForm
    ''' </summary>
    Private Sub initForm()
        showTitleIcon(Me)
    End Sub
    ''' <summary>
    ''' initCombo
    ''' </summary>
    Private Sub initCombo(Optional tranObj As OleDbTransaction = Nothing)
        ' Clears binding and items so ucboFillBySort refills from scratch.
        cboFormat.DataSource = Nothing
        cboFormat.Items.Clear()
        ' Lists only formats for this report that have at least one detail row, which lets
        ' showCustomContent read the first detail row of any listed format. The query runs on
        ' conReg and joins tranObj when one is given.
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where FormatId  in (select distinct FormatId from CustomSMSFormatDet) AND RptName=" & strSQL(rptFormName), cboFormat, conReg, False, False, False, False, False, "2", "Asc", "", tranObj)

        ' Selects the preselected format so refreshForm can load it straight away.
        cboFormat.SelectedValue = gSelCustomFormatID
        ' DropDownList fixes the combo to existing names while a stored format is shown;
        ' refreshFormNew switches to DropDown so a new name can be typed.
        cboFormat.DropDownStyle = ComboBoxStyle.DropDownList
        ' formtID follows the combo's selected value so the save, delete and predefined checks act
        ' on the selected format.
        formtID = cboFormat.SelectedValue
    End Sub
    ''' <summary>
    ''' refreshForm
    ''' </summary>
    Private Sub refreshForm(Optional tranObj As OleDbTransaction = Nothing)
        ' Returns the form to a neutral state, then picks the mode: a real gSelCustomFormatID
        ' loads that format in edit mode, while -1 or -99999 hands over to refreshFormNew.
        initCombo(tranObj)
        txtFormat1.Clear()
        uTxtClear(txtFormat1, txtFormat2, txtFormat3, txtFormat4, txtFormat5, txtFormat6, txtFormat7, txtFormat8)
        chkSelectedContents.DataSource = Nothing
        chkSelectedContents.Items.Clear()
        ' Unticks every available item so an earlier tick does not carry into the next add.
        clearSelection()
        ' Setting index 0 requires chkContents to hold at least one item.
        chkContents.SelectedIndex = 0
        cboFormat.Focus()
        ' Hides the save panel behind the other controls; btnSavFormat_Click brings it to the
        ' front and cancel hides it again.
        tbSaveSMSFormat.Visible = False
        tbSaveSMSFormat.SendToBack()
        ' Disables all eight text boxes; showCustomContent then enables each one whose loaded row
        ' has UserAccess Y.
        uEnableControls(False, txtFormat1, txtFormat2, txtFormat3, txtFormat4, txtFormat5, txtFormat6, txtFormat7, txtFormat8)

        ' Both -99999 and -1 mean no format is preselected.
        If gSelCustomFormatID <> -99999 And gSelCustomFormatID <> -1 Then
            showCustomContent(tranObj)
            ' changeMode's return is kept as editMode, so the delete and existence checks know a
            ' stored format is on screen.
            editMode = changeMode(Me, cnstFrmCaption, True)
        Else
            refreshFormNew(tranObj)
        End If
    End Sub
    ''' <summary>
    ''' refreshFormNew
    ''' </summary>
    Private Sub refreshFormNew(Optional tranObj As OleDbTransaction = Nothing)
        ' Resets the form for a new format. The combo is refilled so the list reflects recent
        ' saves and deletes, but no entry is left selected.
        cboFormat.DataSource = Nothing
        cboFormat.Items.Clear()
        ucboFillBySort("FormatId", "FormatName", "CustomSMSFormat where FormatId  in (select distinct FormatId from CustomSMSFormatDet) AND RptName=" & strSQL(rptFormName), cboFormat, conReg, False, False, False, False, False, "2", "Asc", "", tranObj)

        uTxtClear(txtFormat1, txtFormat2, txtFormat3, txtFormat4, txtFormat5, txtFormat6, txtFormat7, txtFormat8)
        chkSelectedContents.DataSource = Nothing
        chkSelectedContents.Items.Clear()
        clearSelection()
        chkContents.SelectedIndex = 0
        tbSaveSMSFormat.Visible = False
        tbSaveSMSFormat.SendToBack()
        ' DropDown lets the user type a new format name into the combo; btnSavFormat_Click reads
        ' it from cboFormat.Text.
        cboFormat.DropDownStyle = ComboBoxStyle.DropDown
        editMode = changeMode(Me, cnstFrmCaption, False)

        ' -1 marks new mode for isOK, ok and isDeletable, which all test formtID against -1.
        formtID = -1
        ' Blank text and a value of -1 leave no format chosen, so an earlier name is not taken as
        ' the new one.
        cboFormat.Text = ""
        cboFormat.SelectedValue = -1
        cboFormat.Select()
    End Sub
    ''' <summary>
    ''' isOK
    ''' </summary>
    Private Function isOK() As Boolean
        ' Refuses the save when formtID is a predefined id (not -1 and at most 100) and
        ' isExistingRecord finds a CustomSMSFormat row with that id and the current name.
        ' Apostrophes in the name are doubled so they stay inside the SQL string literal.
        If formtID <> -1 And formtID <= 100 And isExistingRecord("CustomSMSFormat", "FormatId=" & formtID & " AND FormatName='" & Replace(myValue, "'", "''") & "'") = True Then
            uMsgE("Modification is not possible for predefined format")
            cboFormat.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' isSavable
    ''' </summary>
    Private Function isSavable() As Boolean
        ' Checks in a fixed order and reports only the first problem: any filled text box whose
        ' item is not in Selected Contents, then any selected text item whose box is empty, and
        ' last an empty selection. Boxes map with a shift: txtFormat1 is Text 1, txtFormat2 is
        ' Content, txtFormat3 is Text 2, up to txtFormat8 for Text 7. Example: Text 1 typed with
        ' only Content selected fails at the first test with "Add Text 1".
        If String.IsNullOrEmpty(txtFormat1.Text) = False And chkSelectedContents.Items.Contains(cnstText1) = False Then
            uMsgE("Add Text 1 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat2.Text) = False And chkSelectedContents.Items.Contains(cnstContentText) = False Then
            uMsgE("Add Content to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat3.Text) = False And chkSelectedContents.Items.Contains(cnstText2) = False Then
            uMsgE("Add Text 2 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat4.Text) = False And chkSelectedContents.Items.Contains(cnstText3) = False Then
            uMsgE("Add Text 3 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat5.Text) = False And chkSelectedContents.Items.Contains(cnstText4) = False Then
            uMsgE("Add Text 4 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat6.Text) = False And chkSelectedContents.Items.Contains(cnstText5) = False Then
            uMsgE("Add Text 5 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat7.Text) = False And chkSelectedContents.Items.Contains(cnstText6) = False Then
            uMsgE("Add Text 6 to Selected Contents") : chkContents.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat8.Text) = False And chkSelectedContents.Items.Contains(cnstText7) = False Then
            uMsgE("Add Text 7 to Selected Contents") : chkContents.Focus()
            Return False

        ElseIf String.IsNullOrEmpty(txtFormat1.Text) = True And chkSelectedContents.Items.Contains(cnstText1) = True Then
            uMsgE("Enter Text 1") : txtFormat1.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat2.Text) = True And chkSelectedContents.Items.Contains(cnstContentText) = True Then
            uMsgE("Enter Content ") : txtFormat2.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat3.Text) = True And chkSelectedContents.Items.Contains(cnstText2) = True Then
            uMsgE("Enter Text 2 ") : txtFormat3.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat4.Text) = True And chkSelectedContents.Items.Contains(cnstText3) = True Then
            uMsgE("Enter Text 3 ") : txtFormat4.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat5.Text) = True And chkSelectedContents.Items.Contains(cnstText4) = True Then
            uMsgE("Enter Text 4 ") : txtFormat5.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat6.Text) = True And chkSelectedContents.Items.Contains(cnstText5) = True Then
            uMsgE("Enter Text 5 ") : txtFormat6.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat7.Text) = True And chkSelectedContents.Items.Contains(cnstText6) = True Then
            uMsgE("Enter Text 6 ") : txtFormat7.Focus()
            Return False
        ElseIf String.IsNullOrEmpty(txtFormat8.Text) = True And chkSelectedContents.Items.Contains(cnstText7) = True Then
            uMsgE("Enter Text 7 ") : txtFormat8.Focus()
            Return False
        ElseIf chkSelectedContents.Items.Count = 0 Then
            uMsgE("Select any content to save")
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' isExistingSaveRecord This function is used check to existing save record
    ''' </summary>
    Private Function isExistingSaveRecord(strTableName As String, Optional strWhereClause As String = "1=1") As Boolean
        ' Runs SELECT 1 with the given condition on conReg, outside any transaction. ExecuteScalar
        ' gives the first column of the first row, or Nothing when no row matches; Nothing
        ' compares as 0 in this late-bound test, so the result is True only when a matching row
        ' exists.
        strWhereClause = strWhereClause
        Dim aCommand = New OleDbCommand()
        Dim recordCheckString = "SELECT 1 FROM " & strTableName & " WHERE " & strWhereClause
        If New OleDbCommand(recordCheckString, conReg).ExecuteScalar = 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' isExistingRecord
    ''' </summary>
    Private Function isExistingRecord(strTableName As String, Optional strWhereClause As String = "1=1") As Boolean
        ' Same existence test as isExistingSaveRecord, but in edit mode the condition is narrowed
        ' with FormatId<>formtID so the format on screen is left out of the match. Example: edit
        ' mode, formtID 120 and clause FormatName='A' become FormatName='A' AND FormatId<>120.
        If editMode = False Then
            strWhereClause = strWhereClause
        Else
            strWhereClause = strWhereClause & " AND FormatId<>" & formtID
        End If
        Dim aCommand = New OleDbCommand()
        Dim recordCheckString = "SELECT 1 FROM " & strTableName & " WHERE " & strWhereClause
        If New OleDbCommand(recordCheckString, conReg).ExecuteScalar = 1 Then Return True
        Return False
    End Function
    ''' <summary>
    ''' saveCustomFormat
    ''' </summary>
    Private Sub saveCustomFormat(transob As OleDbTransaction, Optional ByVal formatIds As Long = 0)
        ' Writes the header row and then one detail row per item in chkSelectedContents, all
        ' through transob, so the caller can commit or roll back the whole save. A formatIds of 0
        ' skips both writes and leaves formatId as it was.
        Dim ht As Hashtable = New Hashtable
        ' Values pass through strSQL, the same helper the combo query uses to put rptFormName into
        ' SQL text.
        ht.Add("FormatName", strSQL(myValue))
        ht.Add("RptName", strSQL(rptFormName))
        If formatIds <> 0 Then
            formatId = formatIds
            ' The header is written with the condition FormatId=formatId, keyed to the id passed
            ' in.
            saveRecords("CustomSMSFormat", ht, "FormatId=" & formatId, conReg, transob)
        End If
        ' Hashtable.Add throws on a key already present, so the table is emptied after the header
        ' and again after each detail row before the next set of keys is added.
        ht.Clear()
        If formatIds <> 0 AndAlso chkSelectedContents.Items.Count <> 0 Then
            For i = 0 To chkSelectedContents.Items.Count - 1
                ' SlOrder is the 1-based list position, which showCustomContent sorts by on
                ' reload, so moving items with up and down changes the saved order. Example: list
                ' Content, Student Name gives SlOrder 1 with ContentsId 2 and the text of
                ' txtFormat2, then SlOrder 2 with ContentsId 10 and no Contents.
                ht.Add("SlOrder", i + 1)
                ht.Add("FormatId", formatId)

                ' Each item matches at most one of the name tests below because the display names
                ' are distinct; an item whose text matches none of them gets no row.
                If chkSelectedContents.Items(i).ToString = cnstText1 Then
                    ht.Add("ContentsId", cnstText1Id)
                    ht.Add("Contents", strSQL(txtFormat1.Text))
                    ' The condition identifies the detail row by FormatId and ContentsId together.
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText1Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstContentText Then
                    ht.Add("ContentsId", cnstContentTextId)
                    ht.Add("Contents", strSQL(txtFormat2.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstContentTextId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText2 Then
                    ht.Add("ContentsId", cnstText2Id)
                    ht.Add("Contents", strSQL(txtFormat3.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText2Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText3 Then
                    ht.Add("ContentsId", cnstText3Id)
                    ht.Add("Contents", strSQL(txtFormat4.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText3Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText4 Then
                    ht.Add("ContentsId", cnstText4Id)
                    ht.Add("Contents", strSQL(txtFormat5.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText4Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText5 Then
                    ht.Add("ContentsId", cnstText5Id)
                    ht.Add("Contents", strSQL(txtFormat6.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText5Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText6 Then
                    ht.Add("ContentsId", cnstText6Id)
                    ht.Add("Contents", strSQL(txtFormat7.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText6Id, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstText7 Then
                    ht.Add("ContentsId", cnstText7Id)
                    ht.Add("Contents", strSQL(txtFormat8.Text))
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstText7Id, conReg, transob)
                End If

                ' Non-text items store only their ContentsId; no Contents key is added for them.
                If chkSelectedContents.Items(i).ToString = cnstGuardian Then
                    ht.Add("ContentsId", cnstGuardianId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstGuardianId, conReg, transob)
                End If

                If chkSelectedContents.Items(i).ToString = cnstStudent Then
                    ht.Add("ContentsId", cnstStudentId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstStudentId, conReg, transob)
                End If

                If chkSelectedContents.Items(i).ToString = cnstScoreSheet Then
                    ht.Add("ContentsId", cnstScoreSheetId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstScoreSheetId, conReg, transob)
                End If

                '----------------------contents-----for score sheet-----------------'
                If chkSelectedContents.Items(i).ToString = cnstDivision Then
                    ' Score sheet items likewise store only their id from the 30 to 36 range.
                    ht.Add("ContentsId", cnstDivisionId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstDivisionId, conReg, transob)
                End If

                If chkSelectedContents.Items(i).ToString = cnstTerm Then
                    ht.Add("ContentsId", cnstTermId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstTermId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstEvaluation Then
                    ht.Add("ContentsId", cnstEvaluationId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstEvaluationId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstSubject Then
                    ht.Add("ContentsId", cnstSubjectId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstSubjectId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstSubjectTotal Then
                    ht.Add("ContentsId", cnstSubjectTotalId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstSubjectTotalId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstSubjectPer Then
                    ht.Add("ContentsId", cnstSubjectPerId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstSubjectPerId, conReg, transob)
                End If
                If chkSelectedContents.Items(i).ToString = cnstSubjectGrade Then
                    ht.Add("ContentsId", cnstSubjectGradeId)
                    saveRecords("CustomSMSFormatDet", ht, "FormatId=" & formatId & " and ContentsId=" & cnstSubjectGradeId, conReg, transob)
                End If
                ht.Clear()
            Next
        End If
        ' Records the saved id so the following refreshForm reselects and reloads this format.
        gSelCustomFormatID = formatId
    End Sub
    ''' <summary>
    ''' isDeletable
    ''' </summary>
    Private Function isDeletable() As Boolean
        ' Deleting needs a stored format on screen: new mode is refused, and so is any id of 100
        ' or less other than -1.
        If Not editMode Then
            uMsgD("in 'New' Mode")
            Return False

        ElseIf formtID <> -1 And formtID <= 100 Then
            uMsgE("Deletion is not possible for predefined Format")
            btnDeleteFormat1.Focus()
            Return False
        End If
        Return True
    End Function
    ''' <summary>
    ''' deleteCustomFormat
    ''' </summary>
    Private Sub deleteCustomFormat(transob As OleDbTransaction)
        ' Detail rows go first, then the header, both in the caller's transaction, so a rollback
        ' restores both together.
        deleteRecords("CustomSMSFormatDet", "FormatId=" & formtID, conReg, transob)
        deleteRecords("CustomSMSFormat", "FormatId=" & formtID, conReg, transob)
    End Sub
    ''' <summary>
    ''' showCustomContent
    ''' </summary>
    Private Sub showCustomContent(Optional tranObj As OleDbTransaction = Nothing)
        ' Loads the detail rows of the combo's selected format and rebuilds chkSelectedContents
        ' from their ContentsId values, filling the matching text box for text items. It does not
        ' clear the list or boxes itself; refreshForm and the combo handler clear them first,
        ' since each call appends. Nothing happens when the combo has no selected value.
        If cboFormat.SelectedValue <> Nothing Then
            Dim cmdText As String
            Dim cmd As OleDbCommand = New OleDbCommand, da As OleDbDataAdapter = New OleDbDataAdapter
            Dim ds As DataSet = New DataSet
            ' ORDER BY SlOrder restores the list order saved by saveCustomFormat.
            cmdText = "select FormatId,ContentsId,Contents,SlOrder,UserAccess from CustomSMSFormatDet where FormatId=" & cboFormat.SelectedValue & " order by SlOrder"
            ' tranObj lets this read take part in a transaction when refreshForm is called with
            ' one.
            cmd = New OleDbCommand(cmdText, conReg, tranObj)
            da = New OleDbDataAdapter(cmd)
            da.Fill(ds)
            cnt = ds.Tables(0).Rows.Count

            ' Reading Rows(0) expects at least one detail row, which the combo's filter on
            ' CustomSMSFormatDet provides. formtID is taken from the data, replacing the value
            ' initCombo read from the combo.
            formtID = ds.Tables(0).Rows(0)("FormatId")
            For i = 0 To ds.Tables(0).Rows.Count - 1
                ' ContentsId is compared with the literal values of the cnst...Id constants: 1 to
                ' 8 are text items that also restore their text, while 9 to 11 and 30 to 36 only
                ' add the list entry. An id outside these adds nothing.
                If ds.Tables(0).Rows(i)("ContentsId") = 1 Then
                    chkSelectedContents.Items.Add(cnstText1)
                    txtFormat1.Text = ds.Tables(0).Rows(i)("Contents")
                    ' UserAccess Y re-enables the box that refreshForm disabled; any other value
                    ' leaves it disabled.
                    txtFormat1.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 2 Then
                    chkSelectedContents.Items.Add(cnstContentText)
                    txtFormat2.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat2.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 3 Then
                    chkSelectedContents.Items.Add(cnstText2)
                    txtFormat3.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat3.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 4 Then
                    chkSelectedContents.Items.Add(cnstText3)
                    txtFormat4.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat4.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 5 Then
                    chkSelectedContents.Items.Add(cnstText4)
                    txtFormat5.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat5.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 6 Then
                    chkSelectedContents.Items.Add(cnstText5)
                    txtFormat6.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat6.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 7 Then
                    chkSelectedContents.Items.Add(cnstText6)
                    txtFormat7.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat7.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 8 Then
                    chkSelectedContents.Items.Add(cnstText7)
                    txtFormat8.Text = ds.Tables(0).Rows(i)("Contents")
                    txtFormat8.Enabled = IIf(ds.Tables(0).Rows(i)("UserAccess") = "Y", True, False)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 9 Then
                    chkSelectedContents.Items.Add(cnstGuardian)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 10 Then
                    chkSelectedContents.Items.Add(cnstStudent)

                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 11 Then
                    chkSelectedContents.Items.Add(cnstScoreSheet)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 30 Then
                    chkSelectedContents.Items.Add(cnstDivision)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 31 Then
                    chkSelectedContents.Items.Add(cnstTerm)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 32 Then
                    chkSelectedContents.Items.Add(cnstEvaluation)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 33 Then
                    chkSelectedContents.Items.Add(cnstSubject)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 34 Then
                    chkSelectedContents.Items.Add(cnstSubjectTotal)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 35 Then
                    chkSelectedContents.Items.Add(cnstSubjectPer)
                ElseIf ds.Tables(0).Rows(i)("ContentsId") = 36 Then
                    chkSelectedContents.Items.Add(cnstSubjectGrade)
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' isContentSelected
    ''' </summary>
    Private Function isContentSelected(chk As CheckedListBox) As Boolean
        ' Returns True at the first ticked item. When the list is empty or nothing is ticked the
        ' function ends without a Return and so yields False, the Boolean default.
        With chk
            If .Items.Count = 0 Then Exit Function
            For i = 0 To .Items.Count - 1
                If .GetItemChecked(i) = True Then
                    Return True
                End If
            Next
        End With
    End Function
    ''' <summary>
    ''' IsAddable
    ''' </summary>
    Private Function IsAddable() As Boolean
        ' Guards btnAddContents so AddContents runs only with at least one ticked available item.
        If isContentSelected(chkContents) = False Then uMsgE("Select any content") : Return False
        Return True
    End Function
    ''' <summary>
    ''' AddContents
    ''' </summary>
    Private Sub AddContents()
        ' Copies each ticked available item to the end of Selected Contents in list order and
        ' unticks it; the item also stays in chkContents. Example: ticking Text 2 and Student Name
        ' appends them in that order.
        If chkContents.Items.Count = 0 Then Exit Sub
        Dim i As Integer
        For i = 0 To chkContents.Items.Count - 1
            If chkContents.GetItemChecked(i) = True Then
                chkSelectedContents.Items.Add(chkContents.Items(i))
                chkContents.SetItemChecked(i, False)
            End If
        Next
    End Sub
    ''' <summary>
    ''' removeSelectedContents
    ''' </summary>
    Private Sub removeSelectedContents()
        ' Snapshots every selected item with a keep flag (False for ticked, True for unticked),
        ' clears the list, then adds back only the kept ones, so the remaining items keep their
        ' relative order. A row is added before each assignment, so tempdt row i always matches
        ' list index i. Example: A ticked, B, C ticked leaves only B.
        Dim tempdt As DataTable = New DataTable
        tempdt.Columns.Add("Contents")
        tempdt.Columns.Add("Status")
        For i = 0 To chkSelectedContents.Items.Count - 1
            tempdt.Rows.Add()
            If chkSelectedContents.GetItemChecked(i) = True Then
                tempdt.Rows(i)("Contents") = chkSelectedContents.Items(i)
                tempdt.Rows(i)("Status") = False
            Else
                tempdt.Rows(i)("Contents") = chkSelectedContents.Items(i)
                tempdt.Rows(i)("Status") = True
            End If
        Next
        chkSelectedContents.Items.Clear()
        If tempdt.Rows.Count <> 0 Then
            For i = 0 To tempdt.Rows.Count - 1
                If tempdt.Rows(i)("Status") = True Then
                    chkSelectedContents.Items.Add(tempdt.Rows(i)("Contents"))
                End If
            Next
        End If
    End Sub
    ''' <summary>
    ''' isRemove
    ''' </summary>
    Private Function isRemove() As Boolean
        ' Guards removal so at least one Selected Contents item is ticked.
        If isContentSelected(chkSelectedContents) = False Then uMsgE("Select any content") : Return False
        Return True
    End Function
    ''' <summary>
    ''' up
    ''' </summary>
    Private Sub up()
        ' Moves the highlighted item one place up by swapping it with the item above, carrying
        ' each tick along, and keeps the moved item highlighted. Nothing moves when the first item
        ' is highlighted. Example: A, B, C with C highlighted and ticked becomes A, C, B with C
        ' still ticked and highlighted.
        If chkSelectedContents.Items.Count = 0 Then Exit Sub
        Dim itm As String
        Dim x, y As Integer
        For i = 0 To chkSelectedContents.Items.Count - 1
            If chkSelectedContents.GetSelected(i) = True Then
                If chkSelectedContents.SelectedIndex <> 0 Then
                    '== Swap
                    itm = chkSelectedContents.Items(i - 1)
                    ' Tick states are read before the swap and reapplied after it, so each tick
                    ' follows its item to the new position.
                    If chkSelectedContents.GetItemCheckState(i) = CheckState.Checked Then
                        x = 1
                    End If
                    If chkSelectedContents.GetItemCheckState(i - 1) = CheckState.Checked Then
                        y = 1
                    End If
                    chkSelectedContents.Items(i - 1) = chkSelectedContents.Items(i)
                    chkSelectedContents.Items(i) = itm
                    ' Highlighting index i-1 keeps the moved item selected, so another press moves
                    ' it further.
                    chkSelectedContents.SetSelected(i - 1, True)
                    If x = 1 Then
                        chkSelectedContents.SetItemChecked(i - 1, True)
                    Else
                        chkSelectedContents.SetItemChecked(i - 1, False)
                    End If
                    If y = 1 Then
                        chkSelectedContents.SetItemChecked(i, True)
                    Else
                        chkSelectedContents.SetItemChecked(i, False)
                    End If
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' down
    ''' </summary>
    Private Sub down()
        ' Mirror of up: swaps the highlighted item with the one below and carries the ticks;
        ' nothing moves when the last item is highlighted.
        If chkSelectedContents.Items.Count = 0 Then Exit Sub
        Dim itm As String
        Dim x, y As Integer
        For i = 0 To chkSelectedContents.Items.Count - 1
            If chkSelectedContents.GetSelected(i) = True Then
                If chkSelectedContents.SelectedIndex <> chkSelectedContents.Items.Count - 1 Then
                    'Swap
                    itm = chkSelectedContents.Items(i + 1)
                    If chkSelectedContents.GetItemCheckState(i) = CheckState.Checked Then
                        x = 1
                    End If
                    If chkSelectedContents.GetItemCheckState(i + 1) = CheckState.Checked Then
                        y = 1
                    End If
                    chkSelectedContents.Items(i + 1) = chkSelectedContents.Items(i)
                    chkSelectedContents.Items(i) = itm
                    chkSelectedContents.SetSelected(i + 1, True)
                    If x = 1 Then
                        chkSelectedContents.SetItemChecked(i + 1, True)
                    Else
                        chkSelectedContents.SetItemChecked(i + 1, False)
                    End If
                    If y = 1 Then
                        chkSelectedContents.SetItemChecked(i, True)
                    Else
                        chkSelectedContents.SetItemChecked(i, False)

                    End If
                    ' Skips the index the item was just moved to, which is now highlighted;
                    ' without this the loop would reach it next and move it down again.
                    i = i + 1
                End If
            End If
        Next
    End Sub
    ''' <summary>
    ''' prev
    ''' </summary>
    Private Sub prev()
        ' Steps the combo to the previous format; the first entry and an empty selection are left
        ' as they are. Changing SelectedIndex raises SelectedIndexChanged.
        If cboFormat.SelectedIndex <> 0 And cboFormat.SelectedIndex <> -1 Then
            cboFormat.SelectedIndex = cboFormat.SelectedIndex - 1
        End If
    End Sub
    ''' <summary>
    ''' nextformat
    ''' </summary>
    Private Sub nextformat()
        ' Steps to the next format unless the last one is selected; with no selection (-1) and a
        ' non-empty list it moves to the first entry.
        If cboFormat.SelectedIndex <> cboFormat.Items.Count - 1 Then
            cboFormat.SelectedIndex = cboFormat.SelectedIndex + 1
        End If
    End Sub
    ''' <summary>
    ''' SmsFormat
    ''' </summary>
    Private Function SmsFormat() As String
        ' Builds a message string by walking Selected Contents in order: text items add a space
        ' and their typed text, and the listed field names add a space, a braced placeholder and a
        ' trailing space. Example: Text 1 with "Dear", then Name, gives " Dear {Name} ". Items
        ' matching none of the names add nothing.
        Dim commonSmsString As String = ""
        ' This local cnt shadows the field of the same name, so the loop leaves the stored row
        ' count unchanged.
        Dim cnt As Integer
        If chkSelectedContents.Items.Count = 0 Then Return ""
        For cnt = 0 To chkSelectedContents.Items.Count - 1
            If chkSelectedContents.Items(cnt).ToString = cnstText1 Then
                commonSmsString = commonSmsString & " " & txtFormat1.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstContentText Then
                commonSmsString = commonSmsString & " " & txtFormat2.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText2 Then
                commonSmsString = commonSmsString & " " & txtFormat3.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText3 Then
                commonSmsString = commonSmsString & " " & txtFormat4.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText4 Then
                commonSmsString = commonSmsString & " " & txtFormat5.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText5 Then
                commonSmsString = commonSmsString & " " & txtFormat6.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText6 Then
                commonSmsString = commonSmsString & " " & txtFormat7.Text
            End If
            If chkSelectedContents.Items(cnt).ToString = cnstText7 Then
                commonSmsString = commonSmsString & " " & txtFormat8.Text
            End If

            If chkSelectedContents.Items(cnt).ToString = "Membership No" Then
                commonSmsString = commonSmsString & " " & "{MembershipNo}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Salutation" Then
                commonSmsString = commonSmsString & " " & "{Salutation}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Name" Then
                commonSmsString = commonSmsString & " " & "{Name}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Permanent Address" Then
                commonSmsString = commonSmsString & " " & "{PermanentAddress}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Present Address" Then
                commonSmsString = commonSmsString & " " & "{PresentAddress}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Area" Then
                commonSmsString = commonSmsString & " " & "{Area}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "District" Then
                commonSmsString = commonSmsString & " " & "{District}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "DOB" Then
                commonSmsString = commonSmsString & " " & "{DOB}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Off.Address" Then
                commonSmsString = commonSmsString & " " & "{OffAddress}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Designation" Then
                commonSmsString = commonSmsString & " " & "{Designation}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Qualification" Then
                commonSmsString = commonSmsString & " " & "{Qualification}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Blood Group" Then
                commonSmsString = commonSmsString & " " & "{BloodGroup}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Mobile No" Then
                commonSmsString = commonSmsString & " " & "{MobileNo}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Phone No" Then
                commonSmsString = commonSmsString & " " & "{PhoneNo}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Off.Phone No" Then
                commonSmsString = commonSmsString & " " & "{OffPhNo}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Religion" Then
                commonSmsString = commonSmsString & " " & "{Religion}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Caste" Then
                commonSmsString = commonSmsString & " " & "{Caste}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Email" Then
                commonSmsString = commonSmsString & " " & "{Email}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Occupation" Then
                commonSmsString = commonSmsString & " " & "{Occupation}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Member Type" Then
                commonSmsString = commonSmsString & " " & "{MemberType}" & " "
            End If
            If chkSelectedContents.Items(cnt).ToString = "Date of Joining" Then
                commonSmsString = commonSmsString & " " & "{Date of joining}" & " "
            End If
        Next
        ' Over 1000 characters shows a message and leaves by Exit Function, so the result is
        ' Nothing rather than the built string.
        If commonSmsString.Length > 1000 Then
            uMsgE("Data exceeds the limit")
            Exit Function
        End If
        Return commonSmsString
    End Function
    ''' <summary>
    ''' contents
    ''' </summary>
    Private Sub contents(contentstring As String)

        If ("{" & contentstring & "}").Length > 1 Then
            Exit Sub
        End If

    End Sub
    ''' <summary>
    ''' clearSelection
    ''' </summary>
    Private Sub clearSelection()
        ' Unticks every available item. The index advances only past unticked items: after an item
        ' is unticked the same index is tested again, found clear, and then passed. Example: items
        ' 0 and 1 ticked take four passes: untick 0, advance, untick 1, advance.
        If chkContents.Items.Count = 0 Then Exit Sub
        Dim i As Integer
        While i <= chkContents.Items.Count - 1
            If chkContents.GetItemChecked(i) = True Then
                chkContents.SetItemChecked(i, False)
            Else
                i = i + 1
            End If
        End While
    End Sub

    ''' <summary>
    ''' ok
    ''' </summary>
    Private Sub ok(Optional tranObj As OleDbTransaction = Nothing)
        ' Saves only a stored, non-predefined format: formtID must not be -1, a header with that
        ' id and the current name must exist, and the id must be above 100. The save runs in its
        ' own transaction on conReg.
        If isOK() = True Then
            ' The name is matched as well as the id, so the combo text must equal the stored
            ' FormatName for the save to go ahead.
            If formtID <> -1 And isExistingSaveRecord("CustomSMSFormat", "FormatId=" & formtID & " AND FormatName='" & Replace(myValue, "'", "''") & "'") = True Then
                If formtID <= 100 Then
                    uMsgE("Modification is not possible for predefined format")
                    ' After the refusal, cancel hides the save panel and re-enables the controls.
                    cancel()
                    cboFormat.Focus()
                Else
                    Me.Cursor = Cursors.WaitCursor
                    ' The transaction passed in is replaced by a new one, committed only after
                    ' every header and detail write succeeds.
                    tranObj = conReg.BeginTransaction
                    Try
                        saveCustomFormat(tranObj, formtID)
                        tranObj.Commit()
                    Catch
                        ' Rollback undoes the partial save, and Throw passes the original
                        ' exception on to btnSavFormat_Click.
                        tranObj.Rollback()
                        Throw
                    End Try
                    uMsgI("Saved Sucessfully")
                    ' refreshForm reloads from the database with gSelCustomFormatID now set to the
                    ' saved id, so the saved format is shown again in edit mode.
                    refreshForm()
                    Me.Cursor = Cursors.Default
                End If
            End If
        End If
        ' The <FORMAT> notice is sent to MainMenu after every save attempt, including refused
        ' ones.
        MainMenu.notify("<FORMAT>", "", "", "")
    End Sub
    ''' <summary>
    ''' cancel
    ''' </summary>
    Private Sub cancel()
        ' Hides the save panel and re-enables the combo, text boxes, buttons and both lists.
        tbSaveSMSFormat.Visible = False
        uEnableControls(True, cboFormat, txtFormat1, txtFormat2, txtFormat3, txtFormat4, txtFormat5, txtFormat6, txtFormat7, txtFormat8, btnSavFormat,
                        btnDeleteFormat1, btnRefresh, btnClose, chkContents, chkSelectedContents)
        tbSaveSMSFormat.SendToBack()
    End Sub

    ''' <summary>
    ''' As in most handlers here, exceptions are caught and reported through errorTrap with the tag
    ''' Item.
    ''' </summary>
    Private Sub FrmCustomFormat_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            init()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
    Private Sub btnRefresh_Click(sender As Object, e As EventArgs) Handles btnRefresh.Click
        Try
            refreshForm()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Returns True only when the user answers Yes; DefaultButton2 makes No the default button.
    ''' </summary>
    Private Function uMsgSavechanges(Formcaption As String, EditName As String) As Boolean

        If MsgBox("Are you sure you want to Save Changes " & EditName & "?", MsgBoxStyle.YesNo + MsgBoxStyle.Question + MsgBoxStyle.DefaultButton2, ("Confirm " & Formcaption & " Edit")) = vbYes Then Return True
        Return False
    End Function
    ''' <summary>
    ''' Validates the content selection first, then takes the format name from the combo text; an
    ''' empty name is refused. traObj is still Nothing when passed to ok, which opens its own
    ''' transaction. The save panel is brought to the front whenever validation passed.
    ''' </summary>
    Private Sub btnSavFormat_Click(sender As Object, e As EventArgs) Handles btnSavFormat.Click
        Dim traObj As OleDbTransaction, inTran As Boolean
        Try
            If isSavable() Then
                myValue = cboFormat.Text
                If myValue <> "" Then
                    ok(traObj)
                Else
                    uMsgE("Enter SMS Format Name") : cboFormat.Select()
                End If
                tbSaveSMSFormat.BringToFront()
            End If
        Catch ex As Exception
            If inTran Then traObj.Rollback()
            errorTrap(ex.Message, "Item")
            ' Restores the cursor, which ok sets to waiting before a save that may throw.
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    ''' <summary>
    ''' After isDeletable and the user's confirmation, deletes the format's detail and header rows
    ''' in one transaction. inTran is True only between BeginTransaction and Commit, so the handler
    ''' rolls back only a transaction that is still open.
    ''' </summary>
    Private Sub btnDeleteFormat1_Click(sender As Object, e As EventArgs) Handles btnDeleteFormat1.Click
        Dim tranObj As OleDbTransaction, inTran As Boolean
        Try
            If isDeletable() Then
                Me.Text = cnstFrmCaption
                If uMsgBoxDelete(cnstFrmCaption, cboFormat.Text) Then
                    Me.Cursor = Cursors.WaitCursor
                    tranObj = conReg.BeginTransaction : inTran = True
                    deleteCustomFormat(tranObj)
                    ' If the deleted format was the preselected one, gSelCustomFormatID becomes -1
                    ' so refreshForm opens in new mode instead of looking up a removed id.
                    If formtID = gSelCustomFormatID Then
                        gSelCustomFormatID = -1
                    End If
                    ' MainMenu is notified before Commit runs.
                    MainMenu.notify("<FORMAT>", "", "", "")
                    tranObj.Commit() : inTran = False
                    ' After the commit the combo is refilled without the deleted format.
                    refreshForm()
                End If
            End If
            Me.Cursor = Cursors.Default
        Catch ex As Exception
            If inTran Then
                tranObj.Rollback()
                errorTrap(ex.Message, "Item")
            Else
                errorTrap(ex.Message, "Item")
            End If
            Me.Cursor = Cursors.Default
        End Try
    End Sub

    Private Sub btnClose_Click(sender As Object, e As EventArgs) Handles btnClose.Click
        Try
            Me.Close()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Reacts only while the combo itself is the active control, so selection changes made in code
    ''' while another control has focus do not reload contents. Before loading, the text boxes and
    ''' Selected Contents are cleared, since showCustomContent appends to them.
    ''' </summary>
    Private Sub cmbFormat_SelectedIndexChanged(sender As Object, e As EventArgs) Handles cboFormat.SelectedIndexChanged
        Try
            If Not IsNothing(Me.ActiveControl) Then
                If Me.ActiveControl.Name = "cboFormat" Then
                    ' The -99999 sentinel and an empty value are ignored.
                    If cboFormat.SelectedValue <> -99999L And cboFormat.SelectedValue <> Nothing Then
                        cboFormat.DropDownStyle = ComboBoxStyle.DropDownList
                        uTxtClear(txtFormat1, txtFormat2, txtFormat3, txtFormat4, txtFormat5, txtFormat6, txtFormat7, txtFormat8)
                        chkSelectedContents.DataSource = Nothing
                        chkSelectedContents.Items.Clear()
                        editMode = changeMode(Me, cnstFrmCaption, True)
                        showCustomContent()
                    End If
                End If
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub
#Region "--BehindCode--"
    ''' <summary>
    ''' Each handler in this region passes a field key to contents and routes any exception to
    ''' errorTrap.
    ''' </summary>
    Private Sub tlSubMembershipNo_Click(sender As Object, e As EventArgs)
        Try
            contents("MembershipNo")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubSalutaion_Click(sender As Object, e As EventArgs)
        Try
            contents("Salutation")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubName_Click(sender As Object, e As EventArgs)
        Try
            contents("Name")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubAddressPermanent_Click(sender As Object, e As EventArgs)
        Try
            contents("PermanentAddress")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlsubPresentAddress_Click(sender As Object, e As EventArgs)
        Try
            contents("PresentAddress")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubArea_Click(sender As Object, e As EventArgs)
        Try
            contents("Area")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubDistrict_Click(sender As Object, e As EventArgs)
        Try
            contents("District")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlsubDOB_Click(sender As Object, e As EventArgs)
        Try
            contents("DOB")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubOffAddress_Click(sender As Object, e As EventArgs)
        Try
            contents("OffAddress")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubDesignation_Click(sender As Object, e As EventArgs)
        Try
            contents("Designation")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubQualification_Click(sender As Object, e As EventArgs)
        Try
            contents("Qualification")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubBloodGrp_Click(sender As Object, e As EventArgs)
        Try
            contents("BloodGroup")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubMobNo_Click(sender As Object, e As EventArgs)
        Try
            contents("MobileNo")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubPhNo_Click(sender As Object, e As EventArgs)
        Try
            contents("PhoneNo")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlsubOffPhNo_Click(sender As Object, e As EventArgs)
        Try
            contents("OffPhNo")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubReligion_Click(sender As Object, e As EventArgs)
        Try
            contents("Religion")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubCaste_Click(sender As Object, e As EventArgs)
        Try
            contents("Caste")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubEmail_Click(sender As Object, e As EventArgs)
        Try
            contents("Email")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubOccupation_Click(sender As Object, e As EventArgs)
        Try
            contents("Occupation")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubMemberType_Click(sender As Object, e As EventArgs)
        Try
            contents("MemberType")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubInfm1_Click(sender As Object, e As EventArgs)
        Try
            contents("Information1")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubInfm2_Click(sender As Object, e As EventArgs)
        Try
            contents("Information2")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubInfm4_Click(sender As Object, e As EventArgs)
        Try
            contents("Information4")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubInfm5_Click(sender As Object, e As EventArgs)
        Try
            contents("Information5")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubInfm6_Click(sender As Object, e As EventArgs)
        Try
            contents("Information6")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub tlSubDOJ_Click(sender As Object, e As EventArgs)
        Try
            contents("Date of joining")
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

#End Region

    ''' <summary>
    ''' Adds only after IsAddable confirms a ticked item; otherwise IsAddable shows a message.
    ''' </summary>
    Private Sub btnAddContents_Click(sender As Object, e As EventArgs) Handles btnAddContents.Click
        Try
            If IsAddable() = True Then
                AddContents()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Removal likewise requires a ticked item in Selected Contents.
    ''' </summary>
    Private Sub btnRemoveContents_Click(sender As Object, e As EventArgs) Handles btnRemoveContents.Click
        Try
            If isRemove() = True Then
                removeSelectedContents()
            End If
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' up and down act on the highlighted item, not on ticked ones.
    ''' </summary>
    Private Sub btnUp_Click(sender As Object, e As EventArgs) Handles btnUp.Click
        Try
            up()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub btnDown_Click(sender As Object, e As EventArgs) Handles btnDown.Click
        Try
            down()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Ignored while the combo text is blank, as in new mode.
    ''' </summary>
    Private Sub btnPrev_Click(sender As Object, e As EventArgs) Handles btnPrev.Click
        Try
            If String.IsNullOrWhiteSpace(cboFormat.Text) = False Then
                prev()
            End If

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' nextformat does its own end-of-list check.
    ''' </summary>
    Private Sub btnNext_Click(sender As Object, e As EventArgs) Handles btnNext.Click
        Try
            nextformat()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter moves focus to the next text box.
    ''' </summary>
    Private Sub txtFormat1_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat1.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat2.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtFormat3_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat3.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat4.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtFormat4_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat4.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat5.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtFormat5_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat5.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat6.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtFormat6_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat6.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat7.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub txtFormat7_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat7.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then txtFormat8.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Enter in the last box sends focus to the available contents list.
    ''' </summary>
    Private Sub txtFormat8_KeyDown(sender As Object, e As KeyEventArgs) Handles txtFormat8.KeyDown
        Try
            If e.KeyValue = Keys.Enter Then chkContents.Focus()
        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    Private Sub cmbFormat_KeyDown(sender As Object, e As KeyEventArgs) Handles cboFormat.KeyDown
    End Sub

    ''' <summary>
    ''' In edit mode with contents shown, entering this tab page reloads the selected format from
    ''' the database, replacing unsaved list changes.
    ''' </summary>
    Private Sub tbpSMSFormatSettingsMthd1_Enter(sender As Object, e As EventArgs)
        If editMode Then
            If chkSelectedContents.Items.Count <> 0 Then
                refreshForm()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Clears the form for a new format name, with formtID set to -1.
    ''' </summary>
    Private Sub btnNew_Click(sender As Object, e As EventArgs) Handles btnNew.Click
        Try
            refreshFormNew()

        Catch ex As Exception
            errorTrap(ex.Message, "Item")
        End Try
    End Sub

    ''' <summary>
    ''' Only hides the save panel and re-enables controls; edits stay on screen.
    ''' </summary>
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        cancel()
    End Sub
End Class
