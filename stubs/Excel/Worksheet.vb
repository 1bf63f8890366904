' Stand-in for Excel's Worksheet, PageSetup, HPageBreaks, Shapes and Pictures (Excel, a host
' program, can't be had here). A sheet keeps its cells, formats, sizes and merges in memory;
' pictures, page breaks and page setup are recorded only.

Imports System.Runtime.InteropServices

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Keeps one sheet's cells, row, column and sheet formats, sizes, hidden rows and columns and
    ''' merges in memory, hands out Range objects over them, and passes saving, printing and PDF
    ''' export on to its workbook or to PdfFile.
    ''' </summary>
    Public Class Worksheet
        Friend Const MaxRows As Integer = 1048576
        Friend Const MaxCols As Integer = 16384
        Private ReadOnly _book As Workbook
        Public Property Name As String
        Public Property Visible As Object = -1
        Public ReadOnly Property PageSetup As New PageSetup
        Public ReadOnly Property HPageBreaks As New PageBreaks
        Public ReadOnly Property VPageBreaks As New PageBreaks
        Public ReadOnly Property Shapes As New Shapes
        Private ReadOnly _charts As New ChartObjects
        Private ReadOnly _pictures As Pictures

        ' Cells by key (row * 16385 + column); formats of whole rows, whole columns and the sheet.
        Friend ReadOnly Cellz As New Dictionary(Of Long, CellData)
        Friend ReadOnly RowFmt As New Dictionary(Of Integer, Dictionary(Of String, Object))
        Friend ReadOnly ColFmt As New Dictionary(Of Integer, Dictionary(Of String, Object))
        Friend ReadOnly AllFmt As New Dictionary(Of String, Object)
        Friend ReadOnly RowHeights As New Dictionary(Of Integer, Double)
        Friend ReadOnly ColWidths As New Dictionary(Of Integer, Double)
        Friend ReadOnly HiddenRows As New HashSet(Of Integer)
        Friend ReadOnly HiddenCols As New HashSet(Of Integer)
        Friend ReadOnly Merges As New List(Of Integer())
        Friend DefaultRowHeight As Double = 15
        Friend DefaultColWidth As Double = 8.43
        Friend Selection As Range

        ''' <summary>A sheet outside any workbook (the files declare "As New Worksheet" before assigning a real one).</summary>
        Public Sub New()
            Me.New(Nothing, "Sheet1")
        End Sub

        Friend Sub New(ByVal book As Workbook, ByVal sheetName As String)
            _book = book
            Name = sheetName
            _pictures = New Pictures(Me)
        End Sub

        Friend Shared Function Key(ByVal row As Integer, ByVal col As Integer) As Long
            Return CLng(row) * 16385 + col
        End Function

        Public ReadOnly Property Application As Application
            Get
                Return If(_book Is Nothing, Nothing, _book.Application)
            End Get
        End Property

        Public ReadOnly Property Parent As Workbook
            Get
                Return _book
            End Get
        End Property

        Public ReadOnly Property Index As Integer
            Get
                Return _book.Sheets.List.IndexOf(Me) + 1
            End Get
        End Property

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(Me, 1, 1, MaxRows, MaxCols, RangeKind.Columns)
            End Get
        End Property

        ''' <summary>sheet("A1") or sheet("A1", "B2"): the files index a sheet as its Range.</summary>
        Default Public ReadOnly Property Item(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Return Range(Cell1, Cell2)
            End Get
        End Property

        ''' <summary>Range("A1"), Range("A1:B2"), Range("A:A"), Range(cell1, cell2) with addresses or ranges.</summary>
        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Integer() = Excel.Range.BoxOf(Me, Cell1)
                If WorkbookFile.Given(Cell2) Then
                    Dim b As Integer() = Excel.Range.BoxOf(Me, Cell2)
                    Return New Range(Me, Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(2), b(2)), Math.Max(a(3), b(3)))
                End If
                Return New Range(Me, a(0), a(1), a(2), a(3))
            End Get
        End Property

        Public ReadOnly Property UsedRange As Range
            Get
                Dim r1 As Integer = Integer.MaxValue, c1 As Integer = Integer.MaxValue, r2 As Integer = 0, c2 As Integer = 0
                For Each kv As KeyValuePair(Of Long, CellData) In Cellz
                    If kv.Value.IsEmpty Then Continue For
                    Dim r As Integer = CInt(kv.Key \ 16385), c As Integer = CInt(kv.Key Mod 16385)
                    r1 = Math.Min(r1, r) : c1 = Math.Min(c1, c) : r2 = Math.Max(r2, r) : c2 = Math.Max(c2, c)
                Next
                If r2 = 0 Then Return New Range(Me, 1, 1, 1, 1)
                Return New Range(Me, r1, c1, r2, c2)
            End Get
        End Property

        Public Function ChartObjects(Optional ByVal Index As Object = Nothing) As Object
            If WorkbookFile.Given(Index) Then Return _charts.Item(Index)
            Return _charts
        End Function

        Public Function Pictures(Optional ByVal Index As Object = Nothing) As Object
            If WorkbookFile.Given(Index) Then Return _pictures.Item(Index)
            Return _pictures
        End Function

        Public Sub Activate()
            _book.Sheets.Active = Me
            _book.Activate()
        End Sub

        ''' <summary>
        ''' Replace is ignored, so passing False does not add this sheet to a group selection as it
        ''' does in Excel.
        ''' </summary>
        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
            Activate()
        End Sub

        ''' <summary>
        ''' Removes the sheet with no prompt, even when it is the last one, where Excel asks first
        ''' when alerts are on and refuses to delete the only visible sheet.
        ''' </summary>
        Public Sub Delete()
            _book.Sheets.List.Remove(Me)
            If _book.Sheets.Active Is Me Then _book.Sheets.Active = _book.Sheets.List.FirstOrDefault()
        End Sub

        ''' <summary>Pastes the clipboard's text (tab-separated columns, one line a row) at the selected cell.</summary>
        Public Sub Paste(Optional ByVal Destination As Object = Nothing, Optional ByVal Link As Object = Nothing)
            ' Only the clipboard's plain text is pasted, and Link is ignored, while Excel pastes
            ' whatever format the clipboard holds.
            Dim at As Range = If(WorkbookFile.Given(Destination), CType(Destination, Range), If(Selection, New Range(Me, 1, 1, 1, 1)))
            Dim text As String = System.Windows.Forms.Clipboard.GetText()
            Dim lines As String() = text.Replace(vbCrLf, vbLf).TrimEnd(vbLf(0)).Split(vbLf(0))
            For i As Integer = 0 To lines.Length - 1
                Dim parts As String() = lines(i).Split(vbTab(0))
                For j As Integer = 0 To parts.Length - 1
                    Dim cell As New Range(Me, at.Row + i, at.Column + j, at.Row + i, at.Column + j)
                    cell.Value = parts(j)
                Next
            Next
        End Sub

        Public Sub SaveAs(ByVal Filename As String, Optional ByVal FileFormat As Object = Nothing, Optional ByVal Password As Object = Nothing,
                          Optional ByVal WriteResPassword As Object = Nothing, Optional ByVal ReadOnlyRecommended As Object = Nothing, Optional ByVal CreateBackup As Object = Nothing,
                          Optional ByVal AddToMru As Object = Nothing, Optional ByVal TextCodepage As Object = Nothing, Optional ByVal TextVisualLayout As Object = Nothing,
                          Optional ByVal Local As Object = Nothing)
            ' Every argument but Filename is ignored, so FileFormat, passwords and CreateBackup
            ' have no effect here.
            _book.SaveAs(Filename)
        End Sub

        Public Sub ExportAsFixedFormat(ByVal Type As XlFixedFormatType, Optional ByVal Filename As Object = Nothing, Optional ByVal Quality As Object = Nothing,
                                       Optional ByVal IncludeDocProperties As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing,
                                       Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal OpenAfterPublish As Object = Nothing,
                                       Optional ByVal FixedFormatExtClassPtr As Object = Nothing)
            ' Type is not checked, so xlTypeXPS also gives a PDF, and From, To, Quality and
            ' OpenAfterPublish are ignored.
            PdfFile.Write(New List(Of Worksheet) From {Me}, CStr(Filename))
        End Sub

        Public Sub PrintOut(Optional ByVal From As Object = Nothing, Optional ByVal [To] As Object = Nothing, Optional ByVal Copies As Object = Nothing,
                            Optional ByVal Preview As Object = Nothing, Optional ByVal ActivePrinter As Object = Nothing, Optional ByVal PrintToFile As Object = Nothing,
                            Optional ByVal Collate As Object = Nothing, Optional ByVal PrToFileName As Object = Nothing, Optional ByVal IgnorePrintAreas As Object = Nothing)
            _book.PrintOut()
        End Sub

        Public Sub PrintPreview(Optional ByVal EnableChanges As Object = Nothing)
            _book.PrintPreview()
        End Sub
    End Class

    ''' <summary>Page settings, kept as given (nothing is printed).</summary>
    Public Class PageSetup
        Public Property TopMargin As Double = 54
        Public Property BottomMargin As Double = 54
        Public Property LeftMargin As Double = 50.4
        Public Property RightMargin As Double = 50.4
        Public Property HeaderMargin As Double = 21.6
        Public Property FooterMargin As Double = 21.6
        Public Property PrintGridlines As Boolean
        Public Property CenterHorizontally As Boolean
        Public Property CenterVertically As Boolean
        Public Property PaperSize As Object = XlPaperSize.xlPaperA4
        Public Property Orientation As Object = XlPageOrientation.xlPortrait
        Public Property Zoom As Object = 100
        Public Property FitToPagesWide As Object = 1
        Public Property FitToPagesTall As Object = 1
        Public Property PrintArea As Object
        Public Property PrintTitleRows As Object
        Public Property PrintTitleColumns As Object
        Public Property CenterHeader As Object
        Public Property CenterFooter As Object
        Public Property LeftHeader As Object
        Public Property LeftFooter As Object
        Public Property RightHeader As Object
        Public Property RightFooter As Object
    End Class

    ''' <summary>HPageBreaks / VPageBreaks: the breaks added, recorded.</summary>
    Public Class PageBreaks
        Implements IEnumerable
        Friend ReadOnly List As New List(Of PageBreak)

        Public Function Add(ByVal Before As Object) As PageBreak
            Dim pb As New PageBreak With {.Location = CType(Before, Range)}
            List.Add(pb)
            Return pb
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Integer) As PageBreak
            Get
                Return List(Index - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.GetEnumerator()
        End Function
    End Class

    Public Class PageBreak
        Public Property Location As Range
        ''' <summary>
        ''' Does nothing: the break stays in the list and in Count, where Excel removes it.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    ''' <summary>Pictures placed on a sheet, recorded with their place and size (nothing is drawn).</summary>
    Public Class Shapes
        Implements IEnumerable
        Friend ReadOnly List As New List(Of Shape)

        Public Function AddPicture(ByVal Filename As String, ByVal LinkToFile As Microsoft.Office.Core.MsoTriState, ByVal SaveWithDocument As Microsoft.Office.Core.MsoTriState,
                                   ByVal Left As Single, ByVal Top As Single, Optional ByVal Width As Single = -1, Optional ByVal Height As Single = -1) As Shape
            ' LinkToFile and SaveWithDocument are ignored, and a Width or Height of -1 is stored
            ' as -1 instead of the picture's own size, as Excel would use.
            Dim sh As New Shape With {.Filename = Filename, .Left = Left, .Top = Top, .Width = Width, .Height = Height, .Name = "Picture " & (List.Count + 1)}
            List.Add(sh)
            Return sh
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                If TypeOf Index Is String Then Return List.First(Function(s) s.Name = CStr(Index))
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class

    Public Class Shape
        Public Property Name As String
        Public Property Filename As String
        Public Property Left As Single
        Public Property Top As Single
        Public Property Width As Single
        Public Property Height As Single
        Public Property LockAspectRatio As Object = Microsoft.Office.Core.MsoTriState.msoTrue
        Public Property Placement As Object
        Public Property Visible As Object = Microsoft.Office.Core.MsoTriState.msoTrue

        Public ReadOnly Property ShapeRange As Shape
            Get
                Return Me
            End Get
        End Property

        Public Sub [Select](Optional ByVal Replace As Object = Nothing)
        End Sub

        ''' <summary>
        ''' Does nothing, so the shape stays in its list and in Count, unlike Excel, which removes
        ''' it.
        ''' </summary>
        Public Sub Delete()
        End Sub
    End Class

    ''' <summary>Worksheet.Pictures(): Insert puts a picture at the selected cell.</summary>
    Public Class Pictures
        Implements IEnumerable
        Private ReadOnly _sheet As Worksheet
        Friend ReadOnly List As New List(Of Shape)

        Friend Sub New(ByVal sheet As Worksheet)
            _sheet = sheet
        End Sub

        Public Function Insert(ByVal Filename As String, Optional ByVal Converter As Object = Nothing) As Shape
            Dim at As Range = If(_sheet.Selection, New Range(_sheet, 1, 1, 1, 1))
            ' Each picture is 100 by 100 points instead of its image's own size.
            Dim sh As New Shape With {.Filename = Filename, .Left = CSng(at.Left), .Top = CSng(at.Top), .Width = 100, .Height = 100, .Name = "Picture " & (List.Count + 1)}
            List.Add(sh)
            Return sh
        End Function

        Default Public ReadOnly Property Item(ByVal Index As Object) As Shape
            Get
                Return List(CInt(Index) - 1)
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return List.Count
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return List.ToList().GetEnumerator()
        End Function
    End Class
End Namespace
