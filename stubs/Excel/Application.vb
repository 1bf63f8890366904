' Stand-in for Excel's Application, Workbooks, Workbook, Sheets and Window (Excel, a host program,
' can't be had here). Workbooks live in memory; SaveAs and Open go through WorkbookFile.

Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    <ComVisible(True), ProgId("Excel.Application")>
    Public Class Application
        Private ReadOnly _workbooks As Workbooks
        Public Property Visible As Boolean
        Public Property DisplayAlerts As Boolean = True
        Public Property ScreenUpdating As Boolean = True
        Public Property UserControl As Boolean
        Public Property Interactive As Boolean = True
        Public Property Caption As String = "Microsoft Excel"
        Public Property WindowState As Object
        Public Property SheetsInNewWorkbook As Integer = 1
        Public Property CutCopyMode As Object
        ''' <summary>
        ''' This stub always holds one window, shared by every workbook. Excel's ActiveWindow is
        ''' Nothing when no workbook window is open.
        ''' </summary>
        Public ReadOnly Property ActiveWindow As New Window
        Friend ActiveBook As Workbook

        Public Sub New()
            _workbooks = New Workbooks(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return Me
            End Get
        End Property

        Public ReadOnly Property Workbooks As Workbooks
            Get
                Return _workbooks
            End Get
        End Property

        Public ReadOnly Property ActiveWorkbook As Workbook
            Get
                Return ActiveBook
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return If(ActiveBook Is Nothing, Nothing, ActiveBook.Sheets)
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return Sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return If(ActiveBook Is Nothing, Nothing, ActiveBook.ActiveSheet)
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return CType(ActiveSheet, Worksheet).Cells
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Return CType(ActiveSheet, Worksheet).Range(Cell1, Cell2)
            End Get
        End Property

        Public Function CentimetersToPoints(ByVal Centimeters As Double) As Double
            Return Centimeters * 72.0 / 2.54
        End Function

        Public Function InchesToPoints(ByVal Inches As Double) As Double
            Return Inches * 72.0
        End Function

        ''' <summary>
        ''' Closes every workbook without saving and without a prompt, whatever DisplayAlerts is.
        ''' Excel asks about unsaved changes when alerts are on.
        ''' </summary>
        Public Sub Quit()
            _workbooks.Close()
        End Sub
    End Class

    Public Class Window
        Public Property Caption As Object
        Public Property Zoom As Object = 100
        Public Property DisplayGridlines As Boolean = True
        Public Property FreezePanes As Boolean
        Public Property SplitRow As Integer
        Public Property SplitColumn As Integer
        Public Property WindowState As Object
        Public Property View As Object
    End Class

    Public Class Workbooks
        Implements IEnumerable
        Private ReadOnly _app As Application
        Friend ReadOnly Books As New List(Of Workbook)

        Friend Sub New(ByVal app As Application)
            _app = app
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Workbook
            Get
                If TypeOf Index Is String Then
                    ' A name that is not found throws InvalidOperationException here, and a bad
                    ' number throws ArgumentOutOfRangeException. Excel raises a COM error in both
                    ' cases.
                    Return Books.First(Function(b) String.Equals(b.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                End If
                Return Books(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Books.Count
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

        Public Function Add(Optional ByVal Template As Object = Nothing) As Workbook
            ' Template is ignored. The name comes from the current count, so after a close a new
            ' book can take a name already in use; Excel keeps counting up through the session.
            Dim book As New Workbook(_app, "Book" & (Books.Count + 1))
            For i As Integer = 1 To Math.Max(1, _app.SheetsInNewWorkbook)
                book.Sheets.AddSheet(Nothing, Nothing)
            Next
            book.Sheets.Activate(1)
            Books.Add(book)
            _app.ActiveBook = book
            Return book
        End Function

        ''' <summary>
        ''' Every argument but Filename is ignored here, including ReadOnly and Password.
        ''' </summary>
        Public Function Open(ByVal Filename As String, Optional ByVal UpdateLinks As Object = Nothing, Optional ByVal [ReadOnly] As Object = Nothing,
                             Optional ByVal Format As Object = Nothing, Optional ByVal Password As Object = Nothing, Optional ByVal WriteResPassword As Object = Nothing,
                             Optional ByVal IgnoreReadOnlyRecommended As Object = Nothing, Optional ByVal Origin As Object = Nothing, Optional ByVal Delimiter As Object = Nothing,
                             Optional ByVal Editable As Object = Nothing, Optional ByVal Notify As Object = Nothing, Optional ByVal Converter As Object = Nothing,
                             Optional ByVal AddToMru As Object = Nothing, Optional ByVal Local As Object = Nothing, Optional ByVal CorruptLoad As Object = Nothing) As Workbook
            Dim book As New Workbook(_app, IO.Path.GetFileName(Filename))
            WorkbookFile.Read(book, Filename)
            book.FullName = Filename
            book.Sheets.Activate(1)
            Books.Add(book)
            _app.ActiveBook = book
            Return book
        End Function

        Public Sub Close()
            For Each b As Workbook In Books.ToList()
                b.Close(False)
            Next
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Books.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Workbook
        Private ReadOnly _app As Application
        Private ReadOnly _sheets As Sheets
        Public Property Name As String
        Public Property FullName As String
        Public Property Saved As Boolean
        Public Property Password As Object

        Friend Sub New(ByVal app As Application, ByVal bookName As String)
            _app = app
            Name = bookName
            _sheets = New Sheets(Me)
        End Sub

        Public ReadOnly Property Application As Application
            Get
                Return _app
            End Get
        End Property

        Public ReadOnly Property Path As String
            Get
                Return If(FullName Is Nothing, "", IO.Path.GetDirectoryName(FullName))
            End Get
        End Property

        Public ReadOnly Property Worksheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property Sheets As Sheets
            Get
                Return _sheets
            End Get
        End Property

        Public ReadOnly Property ActiveSheet As Object
            Get
                Return _sheets.Active
            End Get
        End Property

        Public Sub Activate()
            _app.ActiveBook = Me
        End Sub

        Public Sub Save()
            If FullName IsNot Nothing Then WorkbookFile.Write(Me, FullName)
            Saved = True
        End Sub

        Public Sub SaveAs(Optional ByVal Filename As Object = Nothing, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing,
                          Optional ByVal AccessMode As XlSaveAsAccessMode = XlSaveAsAccessMode.xlNoChange, Optional ByVal ConflictResolution As Object = Nothing,
                          Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing,
                          Optional ByVal Local As Object = Nothing)
            ' FileFormat, Password and the other options are ignored. What is written depends on
            ' WorkbookFile alone, not on the format Excel would be told to use.
            Dim target As String = If(WorkbookFile.Given(Filename), CStr(Filename), If(FullName, Name))
            WorkbookFile.Write(Me, target)
            FullName = target
            Name = IO.Path.GetFileName(target)
            Saved = True
        End Sub

        Public Sub SaveCopyAs(ByVal Filename As Object)
            WorkbookFile.Write(Me, CStr(Filename))
        End Sub

        Public Sub Close(Optional ByVal SaveChanges As Object = Nothing, Optional ByVal Filename As Object = Nothing, Optional ByVal RouteWorkbook As Object = Nothing)
            ' With SaveChanges omitted the book is closed unsaved and without asking. Excel
            ' prompts about unsaved changes when alerts are on.
            If WorkbookFile.Given(SaveChanges) AndAlso CBool(SaveChanges) Then
                If WorkbookFile.Given(Filename) Then
                    SaveAs(Filename)
                ElseIf FullName IsNot Nothing Then
                    Save()
                End If
            End If
            _app.Workbooks.Books.Remove(Me)
            If _app.ActiveBook Is Me Then _app.ActiveBook = _app.Workbooks.Books.LastOrDefault()
        End Sub

        Public Sub ExportAsFixedFormat(ByVal Type As XlFixedFormatType, Optional ByVal Filename As Object = Nothing, Optional ByVal Quality As Object = Nothing,
                                       Optional ByVal IncludeDocProperties As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing,
                                       Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal OpenAfterPublish As Object = Nothing,
                                       Optional ByVal FixedFormatExtClassPtr As Object = Nothing)
            ' Type, the page range and the print-area options are ignored: every sheet goes to
            ' PdfFile, even when XPS is asked for.
            PdfFile.Write(_sheets.List, CStr(Filename))
        End Sub

        Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing,
                            Optional ByVal Preview As Object = Nothing, Optional ByVal ActivePrinter As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing,
                            Optional ByVal Collate As Object = Nothing, Optional ByVal PrToFileName As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing)
            PrintCount += 1
        End Sub

        Public Sub PrintPreview(Optional ByVal EnableChanges As Object = Nothing)
            PreviewCount += 1
        End Sub

        ''' <summary>How often PrintOut / PrintPreview were asked for (nothing is printed or shown).</summary>
        Public Property PrintCount As Integer
        Public Property PreviewCount As Integer
    End Class

    Public Class Sheets
        Implements IEnumerable
        Private ReadOnly _book As Workbook
        Friend ReadOnly List As New List(Of Worksheet)
        Friend Active As Worksheet

        Friend Sub New(ByVal book As Workbook)
            _book = book
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As Object) As Object
            Get
                If TypeOf Index Is String Then
                    Dim ws As Worksheet = List.FirstOrDefault(Function(s) String.Equals(s.Name, CStr(Index), StringComparison.OrdinalIgnoreCase))
                    If ws Is Nothing Then Throw New COMException("Subscript out of range: no sheet named " & CStr(Index))
                    Return ws
                End If
                Dim i As Integer = CInt(Index)
                If i < 1 OrElse i > List.Count Then Throw New COMException("Subscript out of range: sheet " & i)
                Return List(i - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public ReadOnly Property Parent As Workbook
            Get
                Return _book
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return _book.Application
            End Get
        End Property

        ''' <summary>
        ''' Type is ignored, so chart or macro sheets come out as worksheets.
        ''' </summary>
        Public Function Add(Optional ByVal Before As Object = Nothing, Optional ByVal After As Object = Nothing, Optional ByVal Count As Object = Nothing, Optional ByVal Type As Object = Nothing) As Object
            Dim n As Integer = If(WorkbookFile.Given(Count), CInt(Count), 1)
            Dim ws As Worksheet = Nothing
            For i As Integer = 1 To n
                ws = AddSheet(Before, After)
            Next
            Active = ws
            Return ws
        End Function

        Friend Function AddSheet(ByVal Before As Object, ByVal After As Object, Optional ByVal sheetName As String = Nothing) As Worksheet
            If sheetName Is Nothing Then
                Dim k As Integer = List.Count + 1
                Do While List.Any(Function(s) String.Equals(s.Name, "Sheet" & k, StringComparison.OrdinalIgnoreCase))
                    k += 1
                Loop
                sheetName = "Sheet" & k
            End If
            Dim ws As New Worksheet(_book, sheetName)
            Dim pos As Integer
            If WorkbookFile.Given(Before) Then
                pos = List.IndexOf(CType(Before, Worksheet))
            ElseIf WorkbookFile.Given(After) Then
                pos = List.IndexOf(CType(After, Worksheet)) + 1
            ElseIf Active IsNot Nothing Then
                pos = List.IndexOf(Active)
            Else
                pos = List.Count
            End If
            If pos < 0 OrElse pos > List.Count Then pos = List.Count
            List.Insert(pos, ws)
            Return ws
        End Function

        Friend Sub Activate(ByVal index As Integer)
            If List.Count >= index Then Active = List(index - 1)
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class
End Namespace
