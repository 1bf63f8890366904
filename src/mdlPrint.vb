Imports Microsoft.Reporting.WinForms
Imports VB = Microsoft.VisualBasic

Module mdlPrint
    ''' <summary>
    ''' Centres MCHAR by putting the same count of fill characters on each side, half the spare
    ''' width rounded down, then cutting to mlen. For example, "AB" with mlen 7 gives Int(5/2) = 2,
    ''' so "  AB  ", six characters. Text longer than mlen gets no padding and is cut from the
    ''' right.
    ''' </summary>
    Public Function PadCC(ByVal MCHAR As String, ByVal mlen As Integer, Optional ByVal mchar1 As String = " ") 'PADCC

        Dim nstrspace As Integer
        Dim nstring As String

        nstrspace = Int((mlen - VB.Trim(VB.Len(MCHAR))) / 2)

        ' Text wider than the field makes the padding negative; clamping to zero keeps Space and
        ' StrDup from getting a negative count.
        If nstrspace < 0 Then nstrspace = 0
        If mchar1 = " " Then
            nstring = Space(nstrspace) & MCHAR & Space(nstrspace)
        Else
            nstring = StrDup(nstrspace, mchar1) & MCHAR & StrDup(nstrspace, mchar1)
        End If
        PadCC = Left(nstring, mlen)
    End Function

    Public Function PADLL(ByVal MCHAR As String, ByVal mlen As Integer, Optional ByVal mchar1 As String = " ")
        ' Truncating first means mlen - Len(MCHAR) is never negative when mlen is zero or more, so
        ' the fill count is valid. For example, "42" with mlen 5 gives "   42".
        MCHAR = Left(MCHAR, mlen)
        If mchar1 = " " Then
            PADLL = Space(mlen - Len(MCHAR)) & MCHAR
        Else
            PADLL = StrDup(mlen - Len(MCHAR), mchar1) & MCHAR
        End If
    End Function
    Public Function PADRR(ByVal MCHAR As String, ByVal mlen As Integer, Optional ByVal mchar1 As String = " ")
        ' Same truncation as PADLL, but the fill goes after the text, so "42" with mlen 5 gives
        ' "42   ".
        MCHAR = Left(MCHAR, mlen)
        If mchar1 = " " Then
            PADRR = MCHAR & Space(mlen - Len(MCHAR))
        Else
            PADRR = MCHAR & StrDup(mlen - Len(MCHAR), mchar1)
        End If
    End Function
    Public Sub PrintFile(ByVal mFile As String)
        ' Each call overwrites the same TEST.BAT in prnDir with one copy command followed by EXIT.
        mFile = prnDir & mFile
        Dim objWriter As System.IO.StreamWriter
        objWriter = System.IO.File.CreateText(prnDir & "TEST.BAT")
        objWriter.Write(getDosPrintCode(mFile))
        objWriter.WriteLine()
        objWriter.Write("EXIT")
        objWriter.Close()

        ' Shell starts the batch hidden and returns without waiting for it, so printing continues
        ' after this sub ends.
        Shell(prnDir & "TEST.BAT", AppWinStyle.Hide)
    End Sub
    Private Function getDosPrintCode(ByVal strFileName As String) As String
        Dim drPrinter As DataTable

        ' Only the first matching row is used; the printer is chosen by this machine's name.
        drPrinter = getDataTable("SELECT PrinterConnectedComputerName,PrinterShareName  FROM DosPrintSettings WHERE ComputerName = " & strSQL(gMachineName), conSchool, Nothing)
        If drPrinter.Rows.Count = 0 Then
            ' With no row for this machine, the file goes to the local PRN device instead of a
            ' network share.
            getDosPrintCode = "Type " & strFileName & " >  PRN"
        Else
            getDosPrintCode = "Type " & strFileName & " > \\" & drPrinter(0).Item("PrinterConnectedComputerName") & "\" & drPrinter(0).Item("PrinterShareName")
        End If
        drPrinter.Dispose()

    End Function

    ''' <summary>
    ''' Formats one column cell: the text padded to fieldWidth and left aligned, then TrailerSpace
    ''' blanks that separate it from the next column; ra and ca do the same with right and centre
    ''' alignment.
    ''' </summary>
    Public Function la(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        la = PADRR(text, fieldWidth, " ") & Space(TrailerSpace)
    End Function

    Public Function ra(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        ra = PADLL(text, fieldWidth, " ") & Space(TrailerSpace)
    End Function

    Public Function ca(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        ca = PadCC(text, fieldWidth, " ") & Space(TrailerSpace)
    End Function

    Public Function lav(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        ' Val turns the value into a number before padding, so "12abc" prints as 12 and
        ' non-numeric text prints as 0.
        lav = PADRR(Val(text), fieldWidth, " ") & Space(TrailerSpace)
    End Function

    Public Function rav(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        rav = PADLL(Val(text), fieldWidth, " ") & Space(TrailerSpace)
    End Function

    Public Function cav(ByVal text As Object, ByVal fieldWidth As Int64, Optional ByVal TrailerSpace As Int64 = 1) As String
        cav = PadCC(Val(text), fieldWidth, " ") & Space(TrailerSpace)
    End Function
    Public Function DosCenterBoldHeading(ByVal text, ByVal width) As String
        ' ESC E and ESC F are the ESC/P codes that turn emphasized printing on and off, so only
        ' the centred heading prints bold.
        Return CStr(CStr("" & Chr(27) & "E") + PadCC(text, width, " ") + Chr(27) + "F")
    End Function
    Public Sub ReverseSkip(ByVal NoOfSkipInches As Integer, ByVal wr As IO.StreamWriter)
        Dim I As Long
        Dim Total As Long
        Total = NoOfSkipInches

        For I = 1 To Total
            ' One reverse-feed sequence is sent for each count.
            wr.Write("" & Chr(27) & "j" & Chr(216)) 'Reverses by 216/144 = 1 1/2"

        Next
    End Sub
    'Forward Skip Unwanted Lines
    Public Sub ForwardSkip(ByVal NoofSkipLines As Integer, ByVal wr As IO.StreamWriter)
        Dim NoOfLinesToSkip As Long
        Dim I As Long
        NoOfLinesToSkip = NoofSkipLines

        For I = 1 To NoOfLinesToSkip
            ' Writes bare carriage returns with no line feed.
            wr.Write("" & ControlChars.Cr)
        Next
    End Sub
    Public Sub ViewRpt(ByVal rv As ReportViewer, ByVal ds As DataTable, ByVal rdsname As String, ByVal rdlcname As String, Optional ByVal Param As Hashtable = Nothing)
        Dim rds As New ReportDataSource
        rds.Name = rdsname
        rds.Value = ds
        ' Clearing first keeps data sources from an earlier report off this viewer; rdsname must
        ' match a dataset name in the RDLC.
        rv.LocalReport.DataSources.Clear()
        rv.LocalReport.ReportPath = Application.StartupPath & "\\Rdlc\\RALLEREL\\" & rdlcname
        rv.LocalReport.DataSources.Add(rds)
        If Param IsNot Nothing Then
            Dim intNo As Integer = 1
            Dim MReportParameter(50) As ReportParameter
            For Each H As DictionaryEntry In Param
                MReportParameter(intNo) = New ReportParameter(H.Key, H.Value.ToString)
                ' Parameters are set one at a time as the Hashtable yields them, in no fixed
                ' order, and each value is passed as its ToString text.
                rv.LocalReport.SetParameters(New ReportParameter() {MReportParameter(intNo)})
                intNo = intNo + 1
            Next
        End If
        rv.RefreshReport()
        rv.Visible = True
    End Sub
    Public Sub ViewRpt(ByVal rv As ReportViewer, ByVal ds As DataTable, ByVal ds1 As DataTable, ByVal rdsname As String, ByVal rdsname1 As String, ByVal rdlcname As String, Optional ByVal Param As Hashtable = Nothing)
        Dim rds As New ReportDataSource
        Dim rds1 As New ReportDataSource
        rds.Name = rdsname
        rds.Value = ds
        rds1.Name = rdsname1
        rds1.Value = ds1
        rv.LocalReport.DataSources.Clear()
        rv.LocalReport.ReportPath = Application.StartupPath & "\\Rdlc\\RALLEREL\\" & rdlcname
        rv.LocalReport.DataSources.Add(rds)
        ' Both tables are added, so the RDLC can bind two datasets, named by rdsname and rdsname1.
        rv.LocalReport.DataSources.Add(rds1)
        If Param IsNot Nothing Then
            Dim intNo As Integer = 1
            Dim MReportParameter(50) As ReportParameter
            For Each H As DictionaryEntry In Param
                MReportParameter(intNo) = New ReportParameter(H.Key, H.Value.ToString)
                rv.LocalReport.SetParameters(New ReportParameter() {MReportParameter(intNo)})
                intNo = intNo + 1
            Next
        End If
        rv.RefreshReport()
        rv.Visible = True
    End Sub
End Module
