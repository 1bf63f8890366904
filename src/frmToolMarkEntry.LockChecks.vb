' Answers yes/no questions about mark-entry locks and allotments for the course subject, option
' and division picked in the form's combo boxes. It reads the user-power tables over conSchool and
' conReg. Each check that needs courseSubjectTrialId calls getCourseSubjectTrialId before building
' its SQL. Both date checks walk the same chain of lookups: first the USAUserPowerFinal row with a
' lock date for the trial and division, then whether sub-subjects exist, then the option row when
' cboOption is enabled, then tool rows, falling back to option-level or final-level rows when no
' tool row matches. checkDateEntryLock tests the 'Y' flag, compares the tool count with toolNo and
' leaves the found FinalId in tempFinalId. chkDateLocked tests the 'T' flag and skips users whose
' power id is 1.
Partial Public Class frmToolMarkEntry
    Inherits System.Windows.Forms.Form
    Implements IObserver


    ''' <summary>
    ''' Returns True only when getUserPowerFinal, given courseSubjectTrialId and the selected
    ''' subject and division, yields "Y"; any other result gives False.
    ''' </summary>
    Private Function checkMarkEntryLock() As Boolean

        ' Called before courseSubjectTrialId is read, the same order every date check below keeps.
        getCourseSubjectTrialId(Nothing)

        If getUserPowerFinal(courseSubjectTrialId, cboSubject.SelectedValue, cboDivision.SelectedValue, Nothing) = "Y" Then
            Return True
        Else
            Return False
        End If

    End Function

    ''' <summary>
    ''' Returns True when the allotment check is switched on and no USAUserPower row links the
    ''' logged-in user to the selection; returns False when such a row exists or the check is off.
    ''' </summary>
    Private Function checkMarkEntryAllot() As Boolean
        ' A zero from the USA_USER_POWER_SUBJECTS parameter read over conReg turns the check off,
        ' so False comes back without touching USAUserPower.
        If getParams("USA_USER_POWER_SUBJECTS", conReg, Nothing) = 0 Then
            Return False
        ElseIf cboOption.SelectedValue = -99999L Then
            ' The condition is built by concatenating the ids into the text, e.g. user 7, subject
            ' 12, division 3 gives "UserId=7 AND CourseSubjectId=12 AND DivisionId=3".
            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND DivisionId=" & cboDivision.SelectedValue, Nothing) = False Then
                Return True
            Else
                Return False
            End If
        Else
            ' Same lookup narrowed by SubjectId to the chosen option, so an allotment for another
            ' option of the same course subject does not count.
            If isExistingRecord("USAUserPower", "UserId=" & gLoginUserId & " AND CourseSubjectId=" & cboSubject.SelectedValue & " AND SubjectId=" & cboOption.SelectedValue & " AND DivisionId=" & cboDivision.SelectedValue, Nothing) = False Then
                Return True
            Else
                Return False
            End If
        End If
    End Function

    ''' <summary>
    ''' Returns True only when 'Y' finalisation has reached the server date at the deepest level
    ''' found for the selection; each missing row along the chain gives False. As a side effect
    ''' tempFinalId ends up holding the FinalId found, or -1.
    ''' </summary>
    Private Function checkDateEntryLock() As Boolean
        Dim strCommand As String = ""
        Dim comHnd As OleDb.OleDbCommand

        ' Reset first so a FinalId from an earlier call does not survive when this selection has
        ' no final row with a lock date.
        tempFinalId = -1
        Dim finalId As Integer = -1
        Dim finalOptionId As Integer = -1

        '***** Get Course Subject Trial Id *********************************************************************************
        getCourseSubjectTrialId(Nothing)

        '**** Check Whether Option Exist or not for the Course Subject trial Id relevant DivisionId***************
        strCommand = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
        ' ExecuteScalar gives the first column of the first row, so if several final rows match
        ' the trial and division only the first FinalId is used; Nothing means no row has a lock
        ' date.
        comHnd = New OleDb.OleDbCommand(strCommand, conSchool)
        If comHnd.ExecuteScalar IsNot Nothing Then
            ' The query runs a second time here to read the value; the first run only tested
            ' whether a row came back.
            finalId = comHnd.ExecuteScalar
            tempFinalId = finalId
        End If
        '***********************************************************************************************************
        If finalId <> -1 Then
            '*****chck either sub subject exist or not******************************************************************
            strCommand = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
            ' Any row means sub-subjects are defined for this final record; that branch skips all
            ' the date rules below and returns False.
            comHnd = New OleDb.OleDbCommand(strCommand, conSchool)

            '*****if sub does not exist then first exclude the subject option and get the lock date &execute******
            If comHnd.ExecuteScalar Is Nothing Then
                '***** Check for Option Subject Exist or not though current Subject is allocated*****************************
                If cboOption.Enabled = True Then
                    ' Used only while the option combo is enabled: finds the FinalOptionId tying
                    ' the selected option subject to this final row, trial and division.
                    strCommand = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"


                    comHnd = New OleDb.OleDbCommand(strCommand, conSchool)

                    ' No option row means the selected option has no final record, which leads to
                    ' False.
                    If comHnd.ExecuteScalar IsNot Nothing Then
                        finalOptionId = comHnd.ExecuteScalar
                        If finalOptionId <> -1 Then
                            ' Tool rows qualify only when Finalised is 'Y' and the lock date is on
                            ' or before the server date; the date is written month/day/year with
                            ' the invariant culture between # marks, so the SQL text does not
                            ' depend on regional settings.
                            strCommand = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                           USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            Dim tblFinalTool As DataTable = getDataTable(strCommand, conSchool, Nothing)
                            ' Once any tool row qualifies, the lock holds only if the count
                            ' matches toolNo: e.g. with toolNo 3, two qualifying rows give False
                            ' and three give True.
                            If tblFinalTool.Rows.Count > 0 Then
                                If tblFinalTool.Rows.Count = toolNo Then
                                    Return True
                                Else
                                    Return False
                                End If
                            Else
                                '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                                strCommand = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinalOption.Finalised = 'Y') And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                ' With no qualifying tool row, the decision falls back to the
                                ' option row itself being finalised 'Y' with a lock date on or
                                ' before the server date.
                                comHnd = New OleDb.OleDbCommand(strCommand, conSchool)
                                If comHnd.ExecuteScalar IsNot Nothing Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If

                        Else
                            ' A FinalOptionId of -1 read from the table is treated like a missing
                            ' option row.
                            Return False
                        End If

                    Else
                        ' The selected option has no row under this final record.
                        Return False
                    End If
                    '*****if subject Exist******************************************************************
                Else
                    '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                    strCommand = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'Y') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    ' Without an option, tool rows are checked across the whole final record,
                    ' again needing 'Y' and a lock date on or before the server date.
                    Dim tblFinalTool As DataTable = getDataTable(strCommand, conSchool, Nothing)
                    If tblFinalTool.Rows.Count > 0 Then
                        ' Same count rule as the option branch: qualifying rows must equal toolNo
                        ' exactly, so a partial set gives False.
                        If tblFinalTool.Rows.Count = toolNo Then
                            Return True
                        Else
                            Return False
                        End If
                    Else
                        '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                        strCommand = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'Y') And USAUserPowerFinal.LockDate < #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        ' The last fallback checks the final row itself; its lock date must be
                        ' strictly before the server date, unlike the on-or-before test used for
                        ' tools and options.
                        comHnd = New OleDb.OleDbCommand(strCommand, conSchool)
                        If comHnd.ExecuteScalar IsNot Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                ' Reached when sub-subject rows exist for the final record.
                Return False
            End If
        Else
            ' No final row with a lock date exists for this trial and division.
            Return False
        End If
    End Function

    ''' <summary>
    ''' Follows the same chain as checkDateEntryLock but tests Finalised 'T'. Any single qualifying
    ''' tool row is enough here, and tempFinalId is left untouched.
    ''' </summary>
    Private Function chkDateLocked() As Boolean

        ' A user whose power id is 1 is never reported as locked, and no query runs for that user.
        If gLoginUserPowerId = 1 Then Return False

        Dim strCommand As String = ""
        Dim comHnd As OleDb.OleDbCommand

        Dim finalId As Integer = -1
        Dim finalOptionId As Integer = -1

        '***** Get Course Subject Trial Id *********************************************************************************
        getCourseSubjectTrialId(Nothing)

        '**** Check Whether Option Exist or not for the Course Subject trial Id relevant DivisionId***************
        strCommand = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (LockDate IS NOT NULL) AND (DivisionId = " & cboDivision.SelectedValue & ")"
        ' As in the entry check, only the first matching FinalId is used, and Nothing means no
        ' final row has a lock date.
        comHnd = New OleDb.OleDbCommand(strCommand, conSchool)
        If comHnd.ExecuteScalar IsNot Nothing Then
            ' The lookup runs again to read the FinalId.
            finalId = comHnd.ExecuteScalar
        End If
        '***********************************************************************************************************
        If finalId <> -1 Then
            '*****chck either sub subject exist or not******************************************************************
            strCommand = "SELECT distinct 1
                    FROM USAUserPowerFinalSubSubject
                    WHERE (((USAUserPowerFinalSubSubject.FinalId)=" & finalId & "))"
            ' Same sub-subject test as before; when sub-subject rows exist, the method returns
            ' False.
            comHnd = New OleDb.OleDbCommand(strCommand, conSchool)

            '*****if sub does not exist then first exclude the subject option and get the lock date &execute******
            If comHnd.ExecuteScalar Is Nothing Then
                '***** Check for Option Subject Exist or not though current Subject is allocated*****************************
                If cboOption.Enabled = True Then
                    ' Looks up the option row for the selected option subject under this final
                    ' record; no match returns False.
                    strCommand = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.SubjectId = " & cboOption.SelectedValue & ")"

                    comHnd = New OleDb.OleDbCommand(strCommand, conSchool)

                    If comHnd.ExecuteScalar IsNot Nothing Then
                        finalOptionId = comHnd.ExecuteScalar
                        If finalOptionId <> -1 Then
                            ' Tool rows here need Finalised 'T' and a lock date on or before the
                            ' server date, in the same invariant date-literal form.
                            strCommand = "Select USAUserPowerFinalTool.FinalToolId
                                            FROM    USAUserPowerFinalTool INNER JOIN
                                          USAUserPowerFinal ON USAUserPowerFinal.FinalId = USAUserPowerFinalTool.FinalId
                                            WHERE (USAUserPowerFinalTool.FinalId = " & finalId & ") AND (USAUserPowerFinalTool.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND 
                                           (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                            Dim tblFinalTool As DataTable = getDataTable(strCommand, conSchool, Nothing)
                            ' Unlike checkDateEntryLock, toolNo plays no part: one qualifying tool
                            ' row makes the method return True.
                            If tblFinalTool.Rows.Count > 0 Then
                                Return True
                            Else
                                '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                                strCommand = "SELECT  USAUserPowerFinalOption.FinalOptionId
                                    FROM  USAUserPowerFinalOption INNER JOIN
                                    USAUserPowerFinal ON USAUserPowerFinalOption.FinalId = USAUserPowerFinal.FinalId
                                    WHERE  (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ") And (USAUserPowerFinalOption.FinalId = " & finalId & ") And (USAUserPowerFinalOption.FinalOptionId = " & finalOptionId & ") AND (USAUserPowerFinalOption.Finalised = 'T') And USAUserPowerFinalOption.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                                ' The option fallback is read through getDataTable, so a row count
                                ' decides rather than a scalar; the reused tblFinalTool now holds
                                ' option rows.
                                tblFinalTool = getDataTable(strCommand, conSchool, Nothing)
                                If tblFinalTool.Rows.Count > 0 Then
                                    Return True
                                Else
                                    Return False
                                End If
                            End If
                        Else
                            ' An option id of -1 read from the table counts as no option.
                            Return False
                        End If
                    Else
                        ' The selected option has no row under this final record.
                        Return False
                    End If
                    '*****if subject Exist******************************************************************
                Else
                    '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                    strCommand = "Select   USAUserPowerFinalTool.FinalToolId
                                        FROM      USAUserPowerFinalTool INNER JOIN
                                        USAUserPowerFinal ON USAUserPowerFinalTool.FinalId = USAUserPowerFinal.FinalId
                                        WHERE    (USAUserPowerFinalTool.FinalId = " & finalId & ")  AND (USAUserPowerFinal.DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.CourseSubjectTrialId = " & courseSubjectTrialId & ")  AND (USAUserPowerFinalTool.Finalised = 'T') And USAUserPowerFinalTool.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                    ' Without an option, 'T' tool rows for the whole final record are checked, and
                    ' one row is enough.
                    Dim tblFinalTool As DataTable = getDataTable(strCommand, conSchool, Nothing)
                    If tblFinalTool.Rows.Count > 0 Then
                        Return True
                    Else
                        '**** if no tool exist for that sub option & lock date then execute to check sub option lock date****
                        strCommand = "SELECT  FinalId
                         FROM   USAUserPowerFinal
                         WHERE (CourseSubjectTrialId = " & courseSubjectTrialId & ") AND (USAUserPowerFinal.FinalId = " & finalId & ") AND (DivisionId = " & cboDivision.SelectedValue & ") AND (USAUserPowerFinal.Finalised = 'T') And USAUserPowerFinal.LockDate <= #" & Convert.ToDateTime(getServerDate).ToString("MM/dd/yyyy", System.Globalization.CultureInfo.InvariantCulture) & "#"
                        ' The final-level fallback; here the lock date test is on or before the
                        ' server date, matching the tool and option tests in this method.
                        comHnd = New OleDb.OleDbCommand(strCommand, conSchool)
                        If comHnd.ExecuteScalar IsNot Nothing Then
                            Return True
                        Else
                            Return False
                        End If
                    End If
                End If
            Else
                ' Sub-subject rows exist for the final record.
                Return False
            End If
        Else
            ' No final row with a lock date exists for this trial and division.
            Return False
        End If

    End Function

End Class
