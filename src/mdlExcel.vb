' Helpers that drive an Excel instance through COM interop to format a worksheet, save or preview
' it, and shut the instance down. Formatting calls take 1-based row and column numbers.
' xlDrawLines turns column numbers into letters with getExcelColumnChar and hands each border edge
' to xlLineDraw, which builds an "A1:B2" style address. The save routines first write the sheet to
' Temp.xlsx under prnDir, then either show a print preview or ask the user for a target file, and
' they send failures to xlErrorTrap. clearExcelObjects saves, closes and quits, then releases each
' COM object through releaseObject.
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Runtime.InteropServices
Imports System.Diagnostics
Imports System.IO
Imports Microsoft.VisualBasic

Module mdlExcel

    '-------------------------------Draw all border lines
    Public Sub xlDrawLines(ByVal xlsheet As Worksheet, ByVal xlStartRow As Integer, ByVal xlEndRow As Integer, _
                           ByVal xlStartCol As Integer, ByVal xlEndcol As Integer, Optional ByVal LineStyle As Integer = XlLineStyle.xlContinuous, Optional ByVal xlLineAll As Boolean = True, _
                           Optional ByVal drawTop As Boolean = True, Optional ByVal drawBottom As Boolean = True, _
                           Optional ByVal drawLeft As Boolean = True, Optional ByVal drawRight As Boolean = True, _
                           Optional ByVal drawVertical As Boolean = True, Optional ByVal drawHorizontal As Boolean = True, Optional ByVal lineWeight As Integer = XlBorderWeight.xlThin, Optional ByVal rgbColor As String = "0,0,0")
        ' Column numbers are converted to letters once here and reused for every edge, e.g.
        ' columns 1 to 28 become "A" and "AB".
        Dim StartColChar, EndcolChar As String
        StartColChar = mdlExcel.getExcelColumnChar(xlStartCol)
        EndcolChar = mdlExcel.getExcelColumnChar(xlEndcol)
        ' When xlLineAll is True, all six edges (the outer four plus inside vertical and
        ' horizontal) are drawn and the sub returns, so the individual draw flags only matter when
        ' xlLineAll is False.
        If xlLineAll Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlEdgeTop, LineStyle, lineWeight, rgbColor)
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlEdgeBottom, LineStyle, lineWeight, rgbColor)

            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlEdgeLeft, LineStyle, lineWeight, rgbColor)
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlEdgeRight, LineStyle, lineWeight, rgbColor)

            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlInsideVertical, LineStyle, lineWeight, rgbColor)
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                  XlBordersIndex.xlInsideHorizontal, LineStyle, lineWeight, rgbColor)
            Exit Sub
        End If
        ' Each flag draws one Borders index on the same whole range; inside lines only show when
        ' the range spans more than one column or row.
        If drawTop Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                XlBordersIndex.xlEdgeTop, LineStyle, lineWeight, rgbColor)
        End If
        If drawBottom Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
               XlBordersIndex.xlEdgeBottom, LineStyle, lineWeight, rgbColor)
        End If
        If drawRight Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                XlBordersIndex.xlEdgeRight, LineStyle, lineWeight, rgbColor)
        End If
        If drawLeft Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                 XlBordersIndex.xlEdgeLeft, LineStyle, lineWeight, rgbColor)
        End If
        If drawVertical Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                 XlBordersIndex.xlInsideVertical, LineStyle, lineWeight, rgbColor)
        End If
        If drawHorizontal Then
            mdlExcel.xlLineDraw(xlsheet, xlStartRow, xlEndRow, StartColChar, EndcolChar, _
                XlBordersIndex.xlInsideHorizontal, LineStyle, lineWeight, rgbColor)
        End If
    End Sub

    '-----------------------------------Draw single border line
    Public Sub xlLineDraw(ByVal xlsheet As Object, ByVal StartRow As Integer, ByVal endRow As Integer, _
                        ByVal StartColChar As String, ByVal EndcolChar As String, ByVal xlDrawType As Integer, _
                        Optional ByVal LineStyle As Integer = XlLineStyle.xlContinuous, Optional ByVal lineWeight As Integer = XlBorderWeight.xlThin, Optional ByVal rgbColor As String = "0,0,0")
        Dim strColor As String()
        ' The range address is built from letters and row numbers, e.g. "B3:D10"; only the border
        ' picked by xlDrawType is changed.
        With xlsheet.Range(StartColChar & CStr(StartRow) & ":" & EndcolChar & CStr(endRow)).Borders(xlDrawType)
            .LineStyle = LineStyle
            .Weight = lineWeight
            ' ColorIndex is reset to automatic first and then overwritten by the explicit RGB
            ' colour below, so the final colour is the one given in rgbColor.
            .ColorIndex = Excel.Constants.xlAutomatic
        End With
        ' rgbColor must hold at least three comma-separated numbers in red,green,blue order, e.g.
        ' "255,0,0" for red; each part is converted to a number when it is passed to RGB.
        strColor = Split(rgbColor, ",", , vbBinaryCompare)
        ' The colour is set only on the xlDrawType border of the range.
        xlsheet.Range(StartColChar & CStr(StartRow) & ":" & EndcolChar & CStr(endRow)).Borders(xlDrawType).Color = RGB(strColor(0), strColor(1), strColor(2))
    End Sub

#Region "Functions Setting Alignment"

    '------------------------------------------Alignment
    Public Sub xlAllignCell(ByVal xlsheet As Worksheet, ByVal StartCell As String, ByVal EndCell As String, Optional ByVal Bold As Boolean = False, Optional ByVal Merge As Boolean = False, Optional ByVal WordWrap As Boolean = False, Optional ByVal HorAll As Integer = Excel.Constants.xlCenter, Optional ByVal VertAll As Integer = Excel.Constants.xlCenter)
        With xlsheet
            ' Both ends are given as cell addresses such as "A1" and "D1"; alignment defaults to
            ' centred in both directions.
            .Range(StartCell, EndCell).HorizontalAlignment = HorAll
            .Range(StartCell, EndCell).VerticalAlignment = VertAll
            If WordWrap Then
                .Range(StartCell, EndCell).WrapText = True
            End If

            ' Merging comes after alignment and wrap have been set on every cell in the range, so
            ' the merged cell keeps them; bold is applied last.
            If Merge Then .Range(StartCell, EndCell).Merge()
            If Bold Then .Range(StartCell, EndCell).Font.Bold = True
        End With
    End Sub

    '------------------------------------------Set column width
    Public Sub xlSetColumnWidth(ByVal xlsheet As Worksheet, ByVal FirstCol As Integer, ByVal ParamArray widths() As Double)
        Dim xlCol As Integer = FirstCol
        Dim ColWidth As Object

        ' A first column of zero or less makes the sub do nothing, since Excel columns start at 1.
        If FirstCol <= 0 Then Exit Sub

        With xlsheet
            ' Widths go to consecutive columns, e.g. FirstCol 3 with widths 10 and 20 sets column
            ' C to 10 and D to 20.
            For Each ColWidth In widths
                .Columns(xlCol).ColumnWidth = ColWidth
                xlCol = xlCol + 1
            Next
        End With
    End Sub

    '------------------------------------------Set column alignment
    Public Sub xlSetColumnAlign(xlSheet As Worksheet, xlAlign As Integer, ParamArray Colum() As Double)
        Dim iCol As Object

        ' Each value in Colum is used as a 1-based column number, and the alignment applies to the
        ' whole column.
        For Each iCol In Colum
            xlSheet.Columns(iCol).HorizontalAlignment = xlAlign
        Next
    End Sub
    '-----------------------------------------Paste
    Public Sub xlPaste(xlSheet As Worksheet, strClip As String, xlPasteNextPosition As Integer)
        ' The text goes through the system clipboard so Excel can paste it at column A of the
        ' given row; the clipboard is cleared before and after, so whatever the user had copied is
        ' lost.
        Clipboard.Clear()
        Clipboard.SetText(strClip)
        xlSheet.Range("A" & CStr(xlPasteNextPosition)).Select()
        xlSheet.Paste()
        Clipboard.Clear()
    End Sub
#End Region

    '----------------------------------------Save Spreadsheet
    Public Sub xlSave(ByVal xlApp As Excel.Application, ByVal xlBook As Excel.Workbook, ByVal xlsheet As Excel.Worksheet, Optional ByVal toPrint As Boolean = False, Optional ByVal previewCaption As String = "Print Preview", Optional ByVal showPreview As Boolean = True)
        'If temp file exist then delete
        On Error Resume Next
        ' Because of On Error Resume Next, the delete and the preview steps continue past any
        ' failure, so a locked Temp.xlsx does not stop the export.
        If Dir(prnDir & "Temp.xlsx") <> "" Then
            Kill(prnDir & "Temp.xlsx")
        End If
        If toPrint Then
            xlApp.Visible = True
            xlApp.Application.Caption = previewCaption
            xlApp.ActiveWindow.Caption = ""
            ' PrintPreview(True) allows changes in the preview; Excel is shown only while the
            ' preview is open and is hidden again afterward.
            xlsheet.PrintPreview(True)
            xlApp.Visible = False
            xlsheet.SaveAs(prnDir & "Temp.xlsx")
        Else
            xlsheet.SaveAs(prnDir & "Temp.xlsx")

            ' From here on, errors jump to L0 instead of being skipped, so a failed delete or save
            ' reaches the handler.
            On Error GoTo L0
            Dim strpath As SaveFileDialog = New SaveFileDialog
            strpath.Filter = "*.xlsx(Excel)|*.xlsx"
            strpath.ShowDialog()
            ' The dialog result is not checked; an empty FileName is taken to mean the user
            ' cancelled.
            If Not String.IsNullOrEmpty(strpath.FileName) Then
                strpath.Filter = "All Files|*.*"
                Dim filname As String = strpath.FileName
                ' An existing target file is deleted first so SaveAs does not stop to ask about
                ' overwriting it.
                If Dir(filname) <> "" Then
                    Kill(filname)
                End If
                xlsheet.SaveAs(strpath.FileName)
            Else
                Exit Sub
            End If


            ' Exit Sub keeps the normal path from falling into the handler at L0.
            Exit Sub
L0:
            ' Error 55 is the Visual Basic runtime's file-already-open error and produces a
            ' message asking the user to close the file; any other error goes to xlErrorTrap,
            ' which closes the workbook and quits Excel.
            If Err.Number = 55 Then
                uMsgE("Excel file is opened, close and export again")
            Else
                xlErrorTrap(xlApp, xlBook, xlsheet, Err.Number)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Works like xlSave but fills in the dialog with fileName1 and exits when the dialog returns
    ''' anything other than OK.
    ''' </summary>
    Public Sub xlSaveFileName(ByVal xlApp As Excel.Application, ByVal xlBook As Excel.Workbook, ByVal xlsheet As Excel.Worksheet, Optional ByVal toPrint As Boolean = False, Optional ByVal previewCaption As String = "Print Preview", Optional ByVal showPreview As Boolean = True, Optional ByVal fileName1 As String = "")
        'If temp file exist then delete
        On Error Resume Next
        If Dir(prnDir & "Temp.xlsx") <> "" Then
            Kill(prnDir & "Temp.xlsx")
        End If
        If toPrint Then
            xlApp.Visible = True
            xlApp.Application.Caption = previewCaption
            xlApp.ActiveWindow.Caption = ""
            xlsheet.PrintPreview(True)
            xlApp.Visible = False
            xlsheet.SaveAs(prnDir & "Temp.xlsx")
        Else
            xlsheet.SaveAs(prnDir & "Temp.xlsx")

            On Error GoTo L0
            Dim strpath As SaveFileDialog = New SaveFileDialog
            strpath.Filter = "*.xlsx(Excel)|*.xlsx"
            strpath.FileName = fileName1
            If strpath.ShowDialog() <> DialogResult.OK Then Exit Sub
            If Not String.IsNullOrEmpty(strpath.FileName) Then
                strpath.Filter = "All Files|*.*"
                Dim filname As String = strpath.FileName
                If Dir(filname) <> "" Then
                    Kill(filname)
                End If
                xlsheet.SaveAs(strpath.FileName)
            Else
                Exit Sub
            End If


            Exit Sub
L0:
            If Err.Number = 55 Then
                uMsgE("Excel file is opened, close and export again")
            Else
                xlErrorTrap(xlApp, xlBook, xlsheet, Err.Number)
            End If
        End If
    End Sub

    '----------------------------------------Release objects to memory
    Public Sub clearExcelObjects(ByVal xlApp As Excel.Application, ByVal xlBook As Excel.Workbook, ByVal xlsheet1 As Excel.Worksheet, ByVal xlsheet2 As Excel.Worksheet, misValue As Object, Optional ByVal xlsheet3 As Excel.Worksheet = Nothing)
        ' DisplayAlerts is turned off so the overwrite of Temp.xlsx and the close run without
        ' Excel prompts.
        xlApp.DisplayAlerts = False
        ' On any error the code goes on with the next statement, so the releases still run.
        On Error Resume Next
        ' misValue is passed for every optional SaveAs and Close argument that is not set, and the
        ' workbook is saved in the Open XML (.xlsx) format.
        xlBook.SaveAs(prnDir & "Temp.xlsx", FileFormat:=XlFileFormat.xlOpenXMLWorkbook,
                          Password:=misValue, WriteResPassword:=misValue,
                          ReadOnlyRecommended:=misValue, CreateBackup:=misValue,
                          AccessMode:=XlSaveAsAccessMode.xlNoChange, ConflictResolution:=misValue,
                          AddToMru:=misValue, TextCodepage:=misValue,
                          TextVisualLayout:=misValue, Local:=misValue)
        xlBook.Close(SaveChanges:=True, Filename:=misValue, RouteWorkbook:=misValue)

        ' Excel is quit before the references are dropped: the sheets go first, then the workbook,
        ' then the application. xlsheet3 may be Nothing, which releaseObject skips.
        xlApp.Quit()

        releaseObject(xlsheet1)
        releaseObject(xlsheet2)
        releaseObject(xlsheet3)
        releaseObject(xlBook)
        releaseObject(xlApp)
L0:
        If Err.Number <> 0 Then

        End If
    End Sub

    Public Sub releaseObject(ByVal obj As Object)
        Try
            ' ReleaseComObject decrements the runtime callable wrapper's reference count so the
            ' Excel process can end; any exception is swallowed.
            If Not IsNothing(obj) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(obj)
            obj = Nothing
        Catch ex As Exception
            obj = Nothing
        Finally
            ' GC.Collect runs after every release, whether or not it succeeded, so other wrappers
            ' still waiting can be finalised.
            GC.Collect()
        End Try
    End Sub

    '-----------------------------------------Error Trap
    Public Sub xlErrorTrap(ByVal xlApp As Excel.Application, ByVal xlBook As Excel.Workbook, ByVal xlsheet As Excel.Worksheet, ByVal errNo As Double)
        ' Error number 32755 is not reported; any other number goes to errorTrap before the
        ' workbook is closed and Excel is quit.
        If errNo <> 32755 Then
            errorTrap(CStr(Err.Number), "Item")
        End If
        xlBook.Close()
        xlApp.Quit()
        xlApp = Nothing
        xlBook = Nothing
        xlsheet = Nothing
    End Sub

    Public Sub xlSetBold(ByVal xlsheet As Worksheet, ByVal StartCell As String, ByVal EndCell As String)
        ' Cells are given as addresses, e.g. "A1" and "F1" bolds the first six cells of row 1.
        xlsheet.Range(StartCell, EndCell).Font.Bold = True
    End Sub

    Public Function getExcelColumnChar(ByVal col As Integer) As String
        Dim x As Integer
        Dim y As Integer
        Dim strColumn As String
        ' Two-letter columns come from the quotient and remainder by 26. For example, 28 gives x 1
        ' and y 2, so "AB". An exact multiple such as 52 gives y 0, so the first letter steps back
        ' by one and the column ends in "Z", giving "AZ".
        x = Int(col / 26)
        y = col Mod 26
        If col > 26 Then
            If y <> 0 Then
                strColumn = Chr(x + 64) & Chr(y + 64)
            Else
                strColumn = Chr(x - 1 + 64) & "Z"
            End If
            getExcelColumnChar = strColumn
        Else
            ' Columns 1 to 26 map straight to "A" to "Z" through character code col + 64.
            strColumn = Chr(col + 64)
            getExcelColumnChar = strColumn
        End If
    End Function

    Public Sub closeExcelApplication()
        ' Every process named EXCEL is ended without saving, including any Excel window the user
        ' opened separately.
        Dim excelApp As Process() = Process.GetProcessesByName("EXCEL")
        For Each excelProcess As Process In excelApp
            excelProcess.Kill()
        Next
    End Sub

    Public Function isFileOpen(ByVal filePath As String)
        Try
            ' Opening with FileShare.None fails if any other process holds the file; any
            ' exception, including a missing file, is reported as open (True).
            Dim f As FileStream = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.None)
            f.Close()
            Return False
        Catch
            Return True
        End Try
    End Function


End Module
