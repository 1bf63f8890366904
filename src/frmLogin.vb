Imports System.Data
Imports System.Data.OleDb

Public Class frmLogin
    Dim strQry As String
    Dim dt As New DataTable
    Dim loginCount As Integer
    Dim bln

    Private Sub init()
        ' Command() holds the program's command-line text, split on commas; exactly three values
        ' (UBound 2), such as "5,01/04/2020,3", switch to the pre-filled login with academic year
        ' ID, transaction date and user ID, while any other count keeps the interactive form.
        Dim strArgs() = Split(Command(), ",")

        gDataPath = getPath()

        gIsIndependentLogin = True

        If UBound(strArgs) <> -1 Then
            If UBound(strArgs) = 2 Then
                gIsIndependentLogin = False
            End If
        End If

        ' The Register.mdb connection string is built from gDataPath and a password produced by
        ' Decrypt at run time, so the database file must sit in the folder getPath returns.
        strQry = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & "Register.mdb;Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§ši")
        ' The connection is closed before its ConnectionString is replaced, because
        ' OleDbConnection rejects a new connection string while it is open.
        If conReg IsNot Nothing Then
            If conReg.State = ConnectionState.Open Then conReg.Close()
        End If
        conReg.ConnectionString = strQry
        conReg.Open()

        ' Settings rows are keyed by the encrypted menu name, so the literal is passed through
        ' Encrypt before it is compared in SQL.
        strQry = "SELECT Menu,MenuValue FROM Settings WHERE Menu = " & strSQL(Encrypt("USA"))
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        ' A missing USA row and an isMenuAvailable result of False both end the whole application
        ' with End, before any form is usable.
        If dt.Rows.Count > 0 Then
            If isMenuAvailable("USA", IIf(IsDBNull(dt.Rows(0).Item("MenuValue")) = True, "", dt.Rows(0).Item("MenuValue"))) = False Then
                MsgBox("You are not permited to use RALLEREL Software, Contact Software Vendor.", vbCritical)
                End
            End If
        Else
            MsgBox("You are not permited to use RALLEREL Software, Contact Software Vendor.", vbCritical)
            End
        End If
        webConnectivityDet()
        If gIsIndependentLogin = False Then
            ' The three command-line parts are read by position: 0 is the year ID, 1 the date and
            ' 2 the user ID, matching the split in init.
            gAcademicYearID = CLng(getacademicYearID(Command()))
            gTranDate = getTranDate(Command())
            gLoginUserId = CLng(getUserId(Command()))

            strQry = "SELECT * FROM Users WHERE UserID=" & strCSV(gLoginUserId)
            dt = New DataTable
            dt = getDataTable(strQry, conReg, Nothing)
            If dt.Rows.Count > 0 Then
                gLoginUserName = dt.Rows(0).Item("Name")
                gLoginUserPowerId = dt.Rows(0).Item("UserPowerID")
                gIsProgrammer = False
            End If
            schoolDet()
            ConnectFinancialYear()
            ' The same comparison against gls2019TabulationMethd is repeated in login, so both
            ' paths set glsNewTabulationMethod by one rule.
            If gAcademicYearDesc >= gls2019TabulationMethd Then
                glsNewTabulationMethod = True
            Else
                glsNewTabulationMethod = False
            End If
            If isSchoolVersionCheckPassed() = True Then
                checkVersion()
            End If
        Else
            ' Only the interactive path fills the combos and the default user; the command-line
            ' path leaves the controls empty and relies on frmLogin_Activated to move on.
            Call initForm()
            Call refreshForm()
            cboUserName.Select()
        End If
    End Sub

    Private Sub initForm()
        showTitleIcon(Me)
        Text = "Login"
    End Sub

    Private Sub refreshForm()
        uTxtClear(txtPassword, txtSchool)
        initCombo()
        dtpLoginDate.Value = CDate(getServerDate())
        schoolDet()
        ' defaultUser runs after initCombo because setting SelectedValue needs the user list to be
        ' loaded already.
        defaultUser()
    End Sub

    Private Sub initCombo()
        ucboFillBySort("UserID", "Name", "Users", cboUserName, conReg, False, False, True, False, False, "2", "Asc", "", Nothing)
        ucboFillBySort("AcademicYearID", "Description", "AcademicYear", cboAcademicYr, conReg, False, False, False, False, False, "1", "DESC", "", Nothing)
    End Sub

    Private Function isValid() As Boolean
        ' A SelectedValue of -99999 counts as no user chosen; each early Exit Function leaves
        ' isValid at its default False.
        If CDbl(Trim(cboUserName.SelectedValue)) = -99999 Then
            uMsgE("Enter User Name")
            cboUserName.Focus()
            Exit Function
        ElseIf txtPassword.Text = "" Then
            uMsgE("Enter Password")
            txtPassword.Focus()
            Exit Function
        Else
            isValid = True
        End If
    End Function

    Private Sub login()
        strQry = "SELECT * FROM Users WHERE UserID=" & strCSV(cboUserName.SelectedValue)
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            ' The branches either set gIsProgrammer or compare the stored UPassword with the
            ' encrypted input, and both set the login user globals from the fetched row.
            If Encrypt(txtPassword.Text) = ChrW(127) & "Œ}o‹Œ{x|‰" And 1 = dt.Rows(0).Item("UserPowerID") Then
                gIsProgrammer = True
                gLoginUserId = dt.Rows(0).Item("UserID")
                gLoginUserPowerId = dt.Rows(0).Item("UserPowerID")
            ElseIf dt.Rows(0).Item("UPassword") = Encrypt(txtPassword.Text) Then
                gIsProgrammer = False
                gLoginUserId = dt.Rows(0).Item("UserID")
                gLoginUserPowerId = dt.Rows(0).Item("UserPowerID")
            ElseIf dt.Rows(0).Item("UPassword") <> Encrypt(txtPassword.Text) Then
                uMsgE("Invalid Password")
                txtPassword.Focus()
                textBoxSelectAll(txtPassword)
                loginCount = loginCount + 1

                If loginCount >= 3 Then
                    uMsgI("Chance is Over")
                    End
                Else
                    Exit Sub
                End If
            End If
            ' The globals are filled from the controls before ConnectFinancialYear, which reads
            ' gAcademicYearID and overwrites gAcademicYearDesc from the database.
            gAcademicYearDesc = cboAcademicYr.Text
            gAcademicYearID = CInt(cboAcademicYr.SelectedValue)
            gTranDate = CStr(dtpLoginDate.Value)
            gLoginUserName = cboUserName.Text
            Call ConnectFinancialYear()

            If gAcademicYearDesc >= gls2019TabulationMethd Then
                glsNewTabulationMethod = True
            Else
                glsNewTabulationMethod = False
            End If

            ' The main menu opens only when isSchoolVersionCheckPassed returns True; otherwise the
            ' login form stays visible, yet saveDefaultUser below still runs.
            If isSchoolVersionCheckPassed() = True Then
                checkVersion()
                Me.Hide()
                MainMenu.Show()
                ' A frmPatch.VersionStatus of 1 shows frmAlert modally on top of the main menu.
                If frmPatch.VersionStatus = 1 Then
                    frmAlert.BringToFront()
                    frmAlert.ShowDialog()
                End If
            End If

            ' The chosen user is stored as the default so that the next refreshForm preselects it.
            saveDefaultUser()
        End If
    End Sub

    Private Sub ConnectFinancialYear()
        Dim str As String
        Dim strConn As String

        ' The year row gives the Description that names the per-year database file, "School" plus
        ' getConShort of the description plus ".mdb", opened on conSchool.
        str = "SELECT StartDate,EndDate,Description FROM AcademicYear WHERE AcademicYearID = " & gAcademicYearID
        dt = New DataTable
        dt = getDataTable(str, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            gAcademicYearDesc = dt.Rows(0).Item("Description")
            strConn = "School" & getConShort(gAcademicYearDesc) & ".mdb"
            str = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & gDataPath & strConn & ";Persist Security Info=False;Jet OLEDB:Database Password=" & Decrypt("§šj")
            If conSchool IsNot Nothing Then
                If conSchool.State = ConnectionState.Open Then conSchool.Close()
            End If
            conSchool.ConnectionString = str
            conSchool.Open()
        Else
            ' A year ID with no AcademicYear row ends the application, since no school database
            ' can be chosen.
            MsgBox("Database is Not Properly Configured !" + vbNewLine + "Contact Program Vendor !!!", vbCritical + vbOKOnly, "Alert")
            End
        End If
    End Sub

    ''' <summary>
    ''' Only the first School row is used; its name fields are stored encrypted and are decrypted
    ''' into the school globals and the read-only text box.
    ''' </summary>
    Public Sub schoolDet()
        strQry = "SELECT * FROM School"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            gSchoolFirstName = Decrypt(dt.Rows(0).Item("FirstName"))
            gSchoolSecondName = Decrypt(dt.Rows(0).Item("SecondName"))
            gSchoolPlace = Decrypt(dt.Rows(0).Item("Place"))
            txtSchool.Text = gSchoolFirstName & " " & gSchoolSecondName & " " & gSchoolPlace
        End If
    End Sub

    ''select User
    Private Sub selectUser()
        ' The shared frmSelect picker is set to list every Users row (where 1=1) ordered by Name,
        ' placed near this form; the chosen ID comes back through gSelectReturnId.
        With frmSelect
            .LoadSelectDet("UserID", "Name", "''", "''", "''", "''", "''", "''", "''", "''", "''")
            .currCapName1 = "Name"
            .currColWidth(3, 0, 0, 0, 0, 0, 0, 0, 0, 0)
            .currCols = 1
            .currTable = " Users"
            .currOrderBy = "Name"
            .IsExtendedSearch = False
            .currLeft = Me.Location.X + 80
            .currTop = Me.Location.Y + 50
            .currConn = conReg
            .currWhere = "1=1 "
            .currFormHW(245, 360)
            .ShowDialog()
        End With

    End Sub

    Private Sub loadUserName(ByVal currentId As Long)
        ' The lookup uses gSelectReturnId and selects that user in the combo only when the row
        ' still exists.
        strQry = "SELECT * FROM Users WHERE UserID=" & strCSV(gSelectReturnId)
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            cboUserName.SelectedValue = dt.Rows(0).Item("UserID")
        End If
    End Sub

    Private Sub defaultUser()
        ' The first row with a nonzero StDefault becomes the preselected user; with no such row
        ' the combo keeps its current value.
        strQry = "Select UserID From Users Where StDefault<>0"
        dt = New DataTable
        dt = getDataTable(strQry, conReg, Nothing)
        If dt.Rows.Count > 0 Then
            cboUserName.SelectedValue = dt.Rows(0).Item("UserID")
        End If
    End Sub

    Private Sub saveDefaultUser()
        Dim htUsers As New Hashtable

        ' Every user's StDefault is cleared first and then set on the chosen user, so at most one
        ' default remains; CInt(True) is -1, which passes the <>0 test in defaultUser.
        htUsers.Add("StDefault", 0)
        saveRecords("Users", htUsers, "1=1", conReg, Nothing)

        htUsers = New Hashtable
        htUsers.Add("StDefault", CInt(True))
        saveRecords("Users", htUsers, "UserID=" & cboUserName.SelectedValue, conReg, Nothing)
    End Sub

    ''' <summary>
    ''' The three parsing helpers assume at least three comma parts; fewer parts throw an index
    ''' error, which the Try in frmLogin_Load reports through uMsgE.
    ''' </summary>
    Private Function getacademicYearID(ByVal str As String) As Long
        Dim strarray() As String

        strarray = Split(str, ",")
        getacademicYearID = CLng(strarray(0))
    End Function
    'get transaction date
    Private Function getTranDate(ByVal str As String) As String
        Dim strarray() As String
        strarray = Split(str, ",")
        getTranDate = Format(strarray(1), "")
    End Function
    'get  UserId
    Private Function getUserId(ByVal str As String) As String
        Dim strarray() As String
        strarray = Split(str, ",")
        getUserId = CLng(strarray(2))
    End Function
    'web connectivity
    Public Sub webConnectivityDet()
        ' A local DataTable is used here, so the form-level dt stays as init left it.
        Dim dt As New DataTable
        dt = getDataTable("SELECT Menu,MenuValue FROM Settings WHERE Menu = " & strSQL(Encrypt("WEB CONNECTIVITY")), conReg, Nothing)
        If dt.Rows.Count > 0 Then
            ' Web connectivity is False both when the Settings row is missing and when
            ' isMenuAvailable refuses it.
            If isMenuAvailable("WEB CONNECTIVITY", IIf(IsDBNull(dt.Rows(0).Item("MenuValue")) = True, "", dt.Rows(0).Item("MenuValue"))) = True Then
                gISWebConnectivity = True
            Else
                gISWebConnectivity = False
            End If
        Else
            gISWebConnectivity = False
        End If
    End Sub
    ''Events
    'Form Loading
    Private Sub frmLogin_Load(sender As Object, e As EventArgs) Handles Me.Load
        Try
            ' DoEvents lets pending window messages run, such as painting the form, before init
            ' starts its database work.
            Application.DoEvents()
            Call init()
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
    'cancel button click
    Private Sub btnCancel_Click(sender As Object, e As EventArgs) Handles btnCancel.Click
        Me.Close()
    End Sub
    'Login click
    Private Sub btnLogin_Click(sender As Object, e As EventArgs) Handles btnLogin.Click
        Try
            If isValid() = True Then
                login()
            End If
        Catch ex As Exception
            uMsgE(ex.Message)

        End Try
    End Sub
    ' select user
    Private Sub btnPopUserName_Click(sender As Object, e As EventArgs) Handles btnPopUserName.Click
        Try
            selectUser()
            btnPopUserName.Focus()
            ' A return ID of -1 means the picker closed without a choice, and the combo is then
            ' set to 0.
            If gSelectReturnId <> -1 Then
                Call loadUserName(gSelectReturnId)
            Else
                cboUserName.SelectedValue = 0
            End If
        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub

    ''KeyEvents
    Private Sub cmbUserName_KeyDown(sender As Object, e As KeyEventArgs) Handles cboUserName.KeyDown
        ' Enter moves focus along a chain: user combo, picker button, password, academic year,
        ' login date, Login button and then Cancel.
        If e.KeyCode = Keys.Enter Then
            btnPopUserName.Focus()
        End If
    End Sub

    Private Sub btnPopUserName_KeyDown(sender As Object, e As KeyEventArgs) Handles btnPopUserName.KeyDown
        If e.KeyCode = Keys.Enter Then
            txtPassword.Focus()
        End If
    End Sub

    Private Sub txtPassword_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles txtPassword.KeyDown
        If e.KeyCode = Keys.Enter Then
            cboAcademicYr.Focus()
        End If
    End Sub

    Private Sub cmbAcademicYr_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles cboAcademicYr.KeyDown
        If e.KeyCode = Keys.Enter Then
            dtpLoginDate.Focus()
        End If
    End Sub

    Private Sub dtpLoginDate_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles dtpLoginDate.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnLogin.Focus()
        End If
    End Sub

    Private Sub btnLogin_KeyDown(sender As Object, e As Windows.Forms.KeyEventArgs) Handles btnLogin.KeyDown
        If e.KeyCode = Keys.Enter Then
            btnCancel.Focus()
        End If
    End Sub

    Private Sub frmLogin_Activated(sender As Object, e As EventArgs) Handles Me.Activated
        Try
            ' In command-line mode the form hides itself whenever it is activated and shows the
            ' main menu, so the user never sees the login controls.
            If gIsIndependentLogin = False Then
                Me.Hide()
                MainMenu.Show()
                If frmPatch.VersionStatus = 1 Then
                    frmAlert.BringToFront()
                    frmAlert.ShowDialog()
                End If
            End If

        Catch ex As Exception
            uMsgE(ex.Message)
        End Try
    End Sub
End Class
