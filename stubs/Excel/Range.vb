' Stand-in for Excel's Range, Font, Interior, Borders and Border (Excel, a host program, can't be
' had here). A Range is a rectangle of its sheet; values and formats are kept per cell in the
' sheet (formats of whole rows / columns per row / column), so what is written reads back.

Imports System.Globalization

Namespace Microsoft.Office.Interop.Excel

    Friend Enum RangeKind
        Cells
        Rows
        Columns
    End Enum

    Friend Class CellData
        Public Value As Object
        Public Fmt As Dictionary(Of String, Object)

        Public ReadOnly Property IsEmpty As Boolean
            Get
                Return Value Is Nothing AndAlso (Fmt Is Nothing OrElse Fmt.Count = 0)
            End Get
        End Property
    End Class

    Public Class Range
        Implements IEnumerable
        Private ReadOnly _sheet As Worksheet
        Friend ReadOnly R1, C1, R2, C2 As Integer
        Friend ReadOnly Kind As RangeKind

        Friend Sub New(ByVal sheet As Worksheet, ByVal row1 As Integer, ByVal col1 As Integer, ByVal row2 As Integer, ByVal col2 As Integer, Optional ByVal rangeKind As RangeKind = RangeKind.Cells)
            _sheet = sheet
            ' A row or column below 1 is raised to 1, and one past the sheet's edge is cut to that
            ' edge. So Cells(0, 1), or an Offset off the sheet, gives an edge cell here where
            ' Excel raises an error. The two corners may come in any order.
            R1 = Math.Max(1, Math.Min(row1, row2)) : R2 = Math.Min(Worksheet.MaxRows, Math.Max(row1, row2))
            C1 = Math.Max(1, Math.Min(col1, col2)) : C2 = Math.Min(Worksheet.MaxCols, Math.Max(col1, col2))
            Kind = rangeKind
        End Sub

#Region "Addresses"
        ''' <summary>Row and column box (r1, c1, r2, c2) of an address text or a Range.</summary>
        Friend Shared Function BoxOf(ByVal sheet As Worksheet, ByVal cell As Object) As Integer()
            If TypeOf cell Is Range Then
                Dim rg As Range = CType(cell, Range)
                Return {rg.R1, rg.C1, rg.R2, rg.C2}
            End If
            Dim box As Integer() = Nothing
            ' Areas separated by commas are joined into one box that covers them all, so "A1,C3"
            ' becomes A1:C3. Excel keeps them as separate areas.
            For Each area As String In CStr(cell).Replace("$", "").Split(","c)
                Dim parts As String() = area.Trim().Split(":"c)
                Dim a As Integer() = PartOf(parts(0)), b As Integer() = PartOf(parts(parts.Length - 1))
                Dim one As Integer() = {Math.Min(a(0), b(0)), Math.Min(a(1), b(1)), Math.Max(a(2), b(2)), Math.Max(a(3), b(3))}
                box = If(box Is Nothing, one, {Math.Min(box(0), one(0)), Math.Min(box(1), one(1)), Math.Max(box(2), one(2)), Math.Max(box(3), one(3))})
            Next
            Return box
        End Function

        ' "B3" gives row 3 col 2; "B" the whole column; "3" the whole row.
        Private Shared Function PartOf(ByVal text As String) As Integer()
            Dim letters As String = "", digits As String = ""
            For Each ch As Char In text.Trim().ToUpperInvariant()
                If Char.IsLetter(ch) Then letters &= ch Else If Char.IsDigit(ch) Then digits &= ch
            Next
            If letters = "" AndAlso digits = "" Then Throw New ArgumentException("Not a cell address: " & text)
            Dim col As Integer = 0
            For Each ch As Char In letters
                col = col * 26 + (AscW(ch) - 64)
            Next
            If letters = "" Then Return {CInt(digits), 1, CInt(digits), Worksheet.MaxCols}
            If digits = "" Then Return {1, col, Worksheet.MaxRows, col}
            Return {CInt(digits), col, CInt(digits), col}
        End Function

        Friend Shared Function ColumnLetters(ByVal col As Integer) As String
            Dim s As String = ""
            Do While col > 0
                s = ChrW(65 + (col - 1) Mod 26) & s
                col = (col - 1) \ 26
            Loop
            Return s
        End Function

        Private ReadOnly Property AllRows As Boolean
            Get
                Return R1 = 1 AndAlso R2 = Worksheet.MaxRows
            End Get
        End Property

        Private ReadOnly Property AllCols As Boolean
            Get
                Return C1 = 1 AndAlso C2 = Worksheet.MaxCols
            End Get
        End Property

        ' The part of the range that can hold values: whole rows / columns are cut to the sheet's cells.
        Private Function Filled() As Integer()
            If Not AllRows AndAlso Not AllCols Then Return {R1, C1, R2, C2}
            Dim u As Range = _sheet.UsedRange
            Return {Math.Max(R1, u.R1), Math.Max(C1, u.C1), Math.Min(R2, u.R2), Math.Min(C2, u.C2)}
        End Function
#End Region

#Region "Cell storage"
        Private Function CellAt(ByVal r As Integer, ByVal c As Integer, ByVal create As Boolean) As CellData
            Dim cd As CellData = Nothing
            If Not _sheet.Cellz.TryGetValue(Worksheet.Key(r, c), cd) AndAlso create Then
                cd = New CellData
                _sheet.Cellz(Worksheet.Key(r, c)) = cd
            End If
            Return cd
        End Function

        Friend Function GetFmt(ByVal name As String, ByVal dflt As Object) As Object
            Dim v As Object = Nothing
            Dim cd As CellData = CellAt(R1, C1, False)
            If cd IsNot Nothing AndAlso cd.Fmt IsNot Nothing AndAlso cd.Fmt.TryGetValue(name, v) Then Return v
            Dim d As Dictionary(Of String, Object) = Nothing
            ' A row format wins over a column format whatever order they were set in. Excel shows
            ' the one set later at the crossing cell.
            If _sheet.RowFmt.TryGetValue(R1, d) AndAlso d.TryGetValue(name, v) Then Return v
            If _sheet.ColFmt.TryGetValue(C1, d) AndAlso d.TryGetValue(name, v) Then Return v
            If _sheet.AllFmt.TryGetValue(name, v) Then Return v
            Return dflt
        End Function

        Friend Sub SetFmt(ByVal name As String, ByVal value As Object)
            If AllRows AndAlso AllCols Then
                _sheet.AllFmt(name) = value
            ElseIf AllRows Then
                For c As Integer = C1 To C2
                    If Not _sheet.ColFmt.ContainsKey(c) Then _sheet.ColFmt(c) = New Dictionary(Of String, Object)
                    _sheet.ColFmt(c)(name) = value
                Next
            ElseIf AllCols Then
                For r As Integer = R1 To R2
                    If Not _sheet.RowFmt.ContainsKey(r) Then _sheet.RowFmt(r) = New Dictionary(Of String, Object)
                    _sheet.RowFmt(r)(name) = value
                Next
            End If
            If AllRows OrElse AllCols Then
                For Each kv As KeyValuePair(Of Long, CellData) In _sheet.Cellz
                    Dim r As Integer = CInt(kv.Key \ 16385), c As Integer = CInt(kv.Key Mod 16385)
                    If r >= R1 AndAlso r <= R2 AndAlso c >= C1 AndAlso c <= C2 AndAlso kv.Value.Fmt IsNot Nothing Then kv.Value.Fmt.Remove(name)
                Next
                Exit Sub
            End If
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Dim cd As CellData = CellAt(r, c, True)
                    If cd.Fmt Is Nothing Then cd.Fmt = New Dictionary(Of String, Object)
                    cd.Fmt(name) = value
                Next
            Next
        End Sub

        ' Excel keeps numbers as doubles, turns number text into numbers (not under the "@" format)
        ' and takes a leading apostrophe as "text follows".
        Private Function Normalize(ByVal v As Object, ByVal r As Integer, ByVal c As Integer) As Object
            If v Is Nothing OrElse TypeOf v Is DBNull OrElse TypeOf v Is System.Reflection.Missing Then Return Nothing
            If TypeOf v Is String Then
                Dim s As String = CStr(v)
                If s = "" Then Return Nothing
                If s.StartsWith("'") Then Return s.Substring(1)
                Dim d As Double
                ' Text starting with "=" is kept as text and never calculated, whereas Excel
                ' evaluates a formula. Number text is read with the invariant culture, and date
                ' text stays text. Excel follows the system locale and turns both into values.
                If Not s.StartsWith("=") AndAlso s.Any(AddressOf Char.IsDigit) AndAlso Not Equals(New Range(_sheet, r, c, r, c).GetFmt("NumberFormat", "General"), "@") AndAlso
                   Double.TryParse(s.Trim(), NumberStyles.Float, CultureInfo.InvariantCulture, d) Then Return d
                Return s
            End If
            If TypeOf v Is Byte OrElse TypeOf v Is Short OrElse TypeOf v Is Integer OrElse TypeOf v Is Long OrElse TypeOf v Is Single OrElse
               TypeOf v Is Decimal OrElse TypeOf v Is UShort OrElse TypeOf v Is UInteger OrElse TypeOf v Is ULong OrElse TypeOf v Is SByte Then Return Convert.ToDouble(v)
            If TypeOf v Is Char Then Return CStr(v)
            Return v
        End Function

        Private Sub PutValue(ByVal value As Object)
            Dim f As Integer() = Filled()
            Dim arr As Array = TryCast(value, Array)
            If arr IsNot Nothing AndAlso arr.Rank = 2 Then
                Dim lb0 As Integer = arr.GetLowerBound(0), lb1 As Integer = arr.GetLowerBound(1)
                ' An array smaller than the range leaves the remaining cells as they were, where
                ' Excel fills them with #N/A. A larger array is cut to the range.
                For i As Integer = 0 To Math.Min(arr.GetLength(0), f(2) - f(0) + 1) - 1
                    For j As Integer = 0 To Math.Min(arr.GetLength(1), f(3) - f(1) + 1) - 1
                        CellAt(f(0) + i, f(1) + j, True).Value = Normalize(arr.GetValue(lb0 + i, lb1 + j), f(0) + i, f(1) + j)
                    Next
                Next
                Exit Sub
            End If
            If arr IsNot Nothing AndAlso arr.Rank = 1 Then
                For j As Integer = 0 To Math.Min(arr.Length, f(3) - f(1) + 1) - 1
                    For i As Integer = f(0) To f(2)
                        CellAt(i, f(1) + j, True).Value = Normalize(arr.GetValue(arr.GetLowerBound(0) + j), i, f(1) + j)
                    Next
                Next
                Exit Sub
            End If
            For r As Integer = f(0) To f(2)
                For c As Integer = f(1) To f(3)
                    CellAt(r, c, True).Value = Normalize(value, r, c)
                Next
            Next
            ' A merged area keeps its value in its first cell only.
            For Each m As Integer() In _sheet.Merges.Where(Function(x) x(0) >= f(0) AndAlso x(2) <= f(2) AndAlso x(1) >= f(1) AndAlso x(3) <= f(3)).ToList()
                Call New Range(_sheet, m(0), m(1), m(2), m(3)).Merge()
            Next
        End Sub

        ' One cell: its value (Nothing when empty); more: a 1-based 2-D array, as Excel gives.
        Private Function GetValue(ByVal asValue2 As Boolean) As Object
            If R1 = R2 AndAlso C1 = C2 Then Return Cell(R1, C1, asValue2)
            ' For whole rows or columns, only the part inside the used range is returned, and an
            ' empty array when nothing is used. Excel returns every cell.
            Dim f As Integer() = Filled()
            Dim rows As Integer = Math.Max(0, f(2) - f(0) + 1), cols As Integer = Math.Max(0, f(3) - f(1) + 1)
            Dim arr As Array = Array.CreateInstance(GetType(Object), {rows, cols}, {1, 1})
            For i As Integer = 1 To rows
                For j As Integer = 1 To cols
                    arr.SetValue(Cell(f(0) + i - 1, f(1) + j - 1, asValue2), i, j)
                Next
            Next
            Return arr
        End Function

        Private Function Cell(ByVal r As Integer, ByVal c As Integer, ByVal asValue2 As Boolean) As Object
            Dim cd As CellData = CellAt(r, c, False)
            If cd Is Nothing Then Return Nothing
            If asValue2 AndAlso TypeOf cd.Value Is Date Then Return CDate(cd.Value).ToOADate()
            Return cd.Value
        End Function
#End Region

#Region "Cells, rows and columns"
        ''' <summary>Item(row, column) relative to the range's first cell; Item(n) the n-th cell, row or column.</summary>
        Default Public Property Item(ByVal RowIndex As Object, Optional ByVal ColumnIndex As Object = Nothing) As Object
            Get
                Return ItemRange(RowIndex, ColumnIndex)
            End Get
            Set(ByVal value As Object)
                ItemRange(RowIndex, ColumnIndex).Value = value
            End Set
        End Property

        Private Function ItemRange(ByVal RowIndex As Object, ByVal ColumnIndex As Object) As Range
            ' Cells("C5", "O5"): two cell addresses name the block between them, as Range does.
            If TypeOf RowIndex Is String AndAlso TypeOf ColumnIndex Is String AndAlso Not IsNumeric(RowIndex) Then Return _sheet.Range(RowIndex, ColumnIndex)
            If WorkbookFile.Given(ColumnIndex) Then
                Dim col As Integer = If(TypeOf ColumnIndex Is String, PartOf(CStr(ColumnIndex))(1), CInt(ColumnIndex))
                Dim r As Integer = R1 + CInt(RowIndex) - 1, c As Integer = C1 + col - 1
                Return New Range(_sheet, r, c, r, c)
            End If
            If TypeOf RowIndex Is String Then
                Dim b As Integer() = BoxOf(_sheet, RowIndex)
                If Kind = RangeKind.Columns Then Return New Range(_sheet, R1, b(1), R2, b(3), RangeKind.Columns)
                If Kind = RangeKind.Rows Then Return New Range(_sheet, b(0), C1, b(2), C2, RangeKind.Rows)
                Return New Range(_sheet, R1 + b(0) - 1, C1 + b(1) - 1, R1 + b(2) - 1, C1 + b(3) - 1)
            End If
            Dim n As Integer = CInt(RowIndex)
            Select Case Kind
                Case RangeKind.Rows
                    Return New Range(_sheet, R1 + n - 1, C1, R1 + n - 1, C2)
                Case RangeKind.Columns
                    Return New Range(_sheet, R1, C1 + n - 1, R2, C1 + n - 1)
                Case Else
                    Dim w As Integer = C2 - C1 + 1
                    Dim rr As Integer = R1 + (n - 1) \ w, cc As Integer = C1 + (n - 1) Mod w
                    Return New Range(_sheet, rr, cc, rr, cc)
            End Select
        End Function

        Public ReadOnly Property Cells As Range
            Get
                Return New Range(_sheet, R1, C1, R2, C2)
            End Get
        End Property

        Public ReadOnly Property Rows As Range
            Get
                Return New Range(_sheet, R1, C1, R2, C2, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property Columns As Range
            Get
                Return New Range(_sheet, R1, C1, R2, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property EntireRow As Range
            Get
                Return New Range(_sheet, R1, 1, R2, Worksheet.MaxCols, RangeKind.Rows)
            End Get
        End Property

        Public ReadOnly Property EntireColumn As Range
            Get
                Return New Range(_sheet, 1, C1, Worksheet.MaxRows, C2, RangeKind.Columns)
            End Get
        End Property

        Public ReadOnly Property Range(ByVal Cell1 As Object, Optional ByVal Cell2 As Object = Nothing) As Range
            Get
                Dim a As Range = _sheet.Range(Cell1, Cell2)
                Return New Range(_sheet, R1 + a.R1 - 1, C1 + a.C1 - 1, R1 + a.R2 - 1, C1 + a.C2 - 1)
            End Get
        End Property

        Public ReadOnly Property Offset(Optional ByVal RowOffset As Object = Nothing, Optional ByVal ColumnOffset As Object = Nothing) As Range
            Get
                Dim dr As Integer = If(WorkbookFile.Given(RowOffset), CInt(RowOffset), 0), dc As Integer = If(WorkbookFile.Given(ColumnOffset), CInt(ColumnOffset), 0)
                Return New Range(_sheet, R1 + dr, C1 + dc, R2 + dr, C2 + dc, Kind)
            End Get
        End Property

        Public ReadOnly Property Resize(Optional ByVal RowSize As Object = Nothing, Optional ByVal ColumnSize As Object = Nothing) As Range
            Get
                Dim nr As Integer = If(WorkbookFile.Given(RowSize), CInt(RowSize), R2 - R1 + 1), nc As Integer = If(WorkbookFile.Given(ColumnSize), CInt(ColumnSize), C2 - C1 + 1)
                Return New Range(_sheet, R1, C1, R1 + nr - 1, C1 + nc - 1, Kind)
            End Get
        End Property

        Public ReadOnly Property Row As Integer
            Get
                Return R1
            End Get
        End Property

        Public ReadOnly Property Column As Integer
            Get
                Return C1
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Select Case Kind
                    Case RangeKind.Rows : Return R2 - R1 + 1
                    Case RangeKind.Columns : Return C2 - C1 + 1
                    ' Capped at Integer.MaxValue for very large cell ranges, where Excel's Count
                    ' raises an overflow error.
                    Case Else : Return CInt(Math.Min(Integer.MaxValue, CLng(R2 - R1 + 1) * (C2 - C1 + 1)))
                End Select
            End Get
        End Property

        Public ReadOnly Property Address(Optional ByVal RowAbsolute As Object = Nothing, Optional ByVal ColumnAbsolute As Object = Nothing) As String
            Get
                Dim a As String = "$" & ColumnLetters(C1) & "$" & R1
                If R1 = R2 AndAlso C1 = C2 Then Return a
                ' RowAbsolute and ColumnAbsolute are ignored, so the address is always absolute,
                ' such as "$B$3:$D$7". Excel gives a relative form when they are False.
                Return a & ":$" & ColumnLetters(C2) & "$" & R2
            End Get
        End Property

        Public ReadOnly Property Worksheet As Worksheet
            Get
                Return _sheet
            End Get
        End Property

        Public ReadOnly Property Parent As Worksheet
            Get
                Return _sheet
            End Get
        End Property

        Public ReadOnly Property Application As Application
            Get
                Return _sheet.Application
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            ' As with Value, whole rows or columns are walked only inside the used range.
            Dim f As Integer() = Filled()
            Dim list As New List(Of Range)
            Select Case Kind
                Case RangeKind.Rows
                    For r As Integer = f(0) To f(2) : list.Add(New Range(_sheet, r, C1, r, C2)) : Next
                Case RangeKind.Columns
                    For c As Integer = f(1) To f(3) : list.Add(New Range(_sheet, R1, c, R2, c)) : Next
                Case Else
                    For r As Integer = f(0) To f(2)
                        For c As Integer = f(1) To f(3) : list.Add(New Range(_sheet, r, c, r, c)) : Next
                    Next
            End Select
            Return list.GetEnumerator()
        End Function
#End Region

#Region "Values"
        Public Property Value As Object
            Get
                Return GetValue(False)
            End Get
            Set(ByVal v As Object)
                PutValue(v)
            End Set
        End Property

        Public Property Value2 As Object
            Get
                Return GetValue(True)
            End Get
            Set(ByVal v As Object)
                PutValue(v)
            End Set
        End Property

        Public Property Formula As Object
            Get
                ' Gives the stored value itself, a Double for a number, where Excel's Formula
                ' gives text. An empty cell gives "" in both.
                Return If(GetValue(False), "")
            End Get
            Set(ByVal v As Object)
                PutValue(v)
            End Set
        End Property

        Public Property FormulaR1C1 As Object
            Get
                ' There is no A1 to R1C1 conversion: the same text as Formula comes back.
                Return Formula
            End Get
            Set(ByVal v As Object)
                PutValue(v)
            End Set
        End Property

        ''' <summary>The first cell's value as shown: numbers through a plain number format, dates as short dates.</summary>
        Public ReadOnly Property Text As Object
            Get
                Dim v As Object = Cell(R1, C1, False)
                If v Is Nothing Then Return ""
                Dim fmt As String = CStr(GetFmt("NumberFormat", "General"))
                If TypeOf v Is Double AndAlso fmt <> "General" AndAlso fmt <> "@" Then
                    Try
                        ' The number format is used as a .NET custom format, which matches Excel
                        ' only for simple codes such as "0.00". Dates ignore it and take the
                        ' current culture's short date.
                        Return CDbl(v).ToString(fmt, CultureInfo.InvariantCulture)
                    Catch ex As FormatException
                    End Try
                End If
                If TypeOf v Is Date Then Return CDate(v).ToShortDateString()
                If TypeOf v Is Boolean Then Return If(CBool(v), "TRUE", "FALSE")
                Return Convert.ToString(v, CultureInfo.InvariantCulture)
            End Get
        End Property

        Public Function ClearContents() As Object
            Dim f As Integer() = Filled()
            For r As Integer = f(0) To f(2)
                For c As Integer = f(1) To f(3)
                    Dim cd As CellData = CellAt(r, c, False)
                    If cd IsNot Nothing Then cd.Value = Nothing
                Next
            Next
            Return True
        End Function

        Public Function Clear() As Object
            Dim f As Integer() = Filled()
            For r As Integer = f(0) To f(2)
                For c As Integer = f(1) To f(3)
                    ' Only cell entries are removed, so cleared cells show any row, column or
                    ' sheet format again. Excel's Clear leaves them unformatted.
                    _sheet.Cellz.Remove(Worksheet.Key(r, c))
                Next
            Next
            Return True
        End Function
#End Region

#Region "Formats"
        Public ReadOnly Property Font As Font
            Get
                Return New Font(Me)
            End Get
        End Property

        Public ReadOnly Property Interior As Interior
            Get
                Return New Interior(Me)
            End Get
        End Property

        Public ReadOnly Property Borders As Borders
            Get
                Return New Borders(Me)
            End Get
        End Property

        Public Function BorderAround(Optional ByVal LineStyle As Object = Nothing, Optional ByVal Weight As XlBorderWeight = XlBorderWeight.xlThin,
                                     Optional ByVal ColorIndex As XlColorIndex = XlColorIndex.xlColorIndexAutomatic, Optional ByVal Color As Object = Nothing) As Object
            For Each edge As XlBordersIndex In {XlBordersIndex.xlEdgeLeft, XlBordersIndex.xlEdgeTop, XlBordersIndex.xlEdgeBottom, XlBordersIndex.xlEdgeRight}
                Dim b As Border = Borders(edge)
                b.LineStyle = If(WorkbookFile.Given(LineStyle), LineStyle, XlLineStyle.xlContinuous)
                b.Weight = Weight
                If WorkbookFile.Given(Color) Then b.Color = Color Else b.ColorIndex = ColorIndex
            Next
            Return True
        End Function

        Public Property NumberFormat As Object
            Get
                Return GetFmt("NumberFormat", "General")
            End Get
            Set(ByVal v As Object)
                SetFmt("NumberFormat", v)
            End Set
        End Property

        Public Property NumberFormatLocal As Object
            Get
                ' No translation is made between local and English format codes, unlike Excel.
                Return NumberFormat
            End Get
            Set(ByVal v As Object)
                NumberFormat = v
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return GetFmt("HorizontalAlignment", XlHAlign.xlHAlignGeneral)
            End Get
            Set(ByVal v As Object)
                SetFmt("HorizontalAlignment", v)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return GetFmt("VerticalAlignment", XlVAlign.xlVAlignBottom)
            End Get
            Set(ByVal v As Object)
                SetFmt("VerticalAlignment", v)
            End Set
        End Property

        Public Property WrapText As Object
            Get
                Return GetFmt("WrapText", False)
            End Get
            Set(ByVal v As Object)
                SetFmt("WrapText", v)
            End Set
        End Property

        Public Property ShrinkToFit As Object
            Get
                Return GetFmt("ShrinkToFit", False)
            End Get
            Set(ByVal v As Object)
                SetFmt("ShrinkToFit", v)
            End Set
        End Property

        Public Property Orientation As Object
            Get
                Return GetFmt("Orientation", 0)
            End Get
            Set(ByVal v As Object)
                SetFmt("Orientation", v)
            End Set
        End Property

        Public Property IndentLevel As Object
            Get
                Return GetFmt("IndentLevel", 0)
            End Get
            Set(ByVal v As Object)
                SetFmt("IndentLevel", v)
            End Set
        End Property

        ''' <summary>The cell style: its WrapText / alignment apply to the whole sheet, as changing Excel's Normal style does.</summary>
        Public Property Style As Object
            Get
                Return New Style(New Range(_sheet, 1, 1, Worksheet.MaxRows, Worksheet.MaxCols), CStr(GetFmt("Style", "Normal")))
            End Get
            Set(ByVal v As Object)
                SetFmt("Style", If(TypeOf v Is Style, CType(v, Style).Name, v))
            End Set
        End Property

        Public Property Locked As Object
            Get
                Return GetFmt("Locked", True)
            End Get
            Set(ByVal v As Object)
                SetFmt("Locked", v)
            End Set
        End Property

        Public Function Merge(Optional ByVal Across As Object = Nothing) As Object
            ' Across is ignored, so the whole box becomes one merge even where Excel would merge
            ' each row separately.
            _sheet.Merges.RemoveAll(Function(m) m(0) <= R2 AndAlso m(2) >= R1 AndAlso m(1) <= C2 AndAlso m(3) >= C1)
            If R1 <> R2 OrElse C1 <> C2 Then _sheet.Merges.Add({R1, C1, R2, C2})
            For r As Integer = R1 To R2
                For c As Integer = C1 To C2
                    Dim cd As CellData = CellAt(r, c, False)
                    If cd IsNot Nothing AndAlso (r <> R1 OrElse c <> C1) Then cd.Value = Nothing
                Next
            Next
            Return True
        End Function

        Public Function UnMerge() As Object
            _sheet.Merges.RemoveAll(Function(m) m(0) <= R2 AndAlso m(2) >= R1 AndAlso m(1) <= C2 AndAlso m(3) >= C1)
            Return True
        End Function

        Public Property MergeCells As Object
            Get
                ' True only when one merged area covers the whole range. For a range that is
                ' partly merged this gives False, where Excel gives Null.
                Return _sheet.Merges.Any(Function(m) m(0) <= R1 AndAlso m(2) >= R2 AndAlso m(1) <= C1 AndAlso m(3) >= C2)
            End Get
            Set(ByVal v As Object)
                If CBool(v) Then Merge() Else UnMerge()
            End Set
        End Property

        Public Property ColumnWidth As Object
            Get
                Dim w As Double
                ' Reads the first column's width; Excel gives Null when the columns' widths
                ' differ.
                Return If(_sheet.ColWidths.TryGetValue(C1, w), w, _sheet.DefaultColWidth)
            End Get
            Set(ByVal v As Object)
                If AllCols Then
                    _sheet.DefaultColWidth = CDbl(v) : _sheet.ColWidths.Clear()
                Else
                    For c As Integer = C1 To C2 : _sheet.ColWidths(c) = CDbl(v) : Next
                End If
            End Set
        End Property

        Public Property RowHeight As Object
            Get
                Dim h As Double
                Return If(_sheet.RowHeights.TryGetValue(R1, h), h, _sheet.DefaultRowHeight)
            End Get
            Set(ByVal v As Object)
                If AllRows Then
                    _sheet.DefaultRowHeight = CDbl(v) : _sheet.RowHeights.Clear()
                Else
                    For r As Integer = R1 To R2 : _sheet.RowHeights(r) = CDbl(v) : Next
                End If
            End Set
        End Property

        ''' <summary>Hides whole rows (or whole columns when the range spans every row).</summary>
        Public Property Hidden As Object
            Get
                ' Any range that does not span every row hides its rows here. Excel raises an
                ' error for a range that is neither whole rows nor whole columns. Rows more than
                ' 100000 past the first are left as they are.
                If AllRows AndAlso Not AllCols Then Return _sheet.HiddenCols.Contains(C1)
                Return _sheet.HiddenRows.Contains(R1)
            End Get
            Set(ByVal v As Object)
                If AllRows AndAlso Not AllCols Then
                    For c As Integer = C1 To C2
                        If CBool(v) Then _sheet.HiddenCols.Add(c) Else _sheet.HiddenCols.Remove(c)
                    Next
                Else
                    For r As Integer = R1 To Math.Min(R2, R1 + 100000)
                        If CBool(v) Then _sheet.HiddenRows.Add(r) Else _sheet.HiddenRows.Remove(r)
                    Next
                End If
            End Set
        End Property

        Public Function AutoFit() As Object
            ' Does nothing: widths and heights keep their set values, where Excel sizes them to
            ' the contents.
            Return True
        End Function
#End Region

#Region "Place on the sheet (points)"
        Private Function ColPoints(ByVal c As Integer) As Double
            If _sheet.HiddenCols.Contains(c) Then Return 0
            Dim w As Double
            If Not _sheet.ColWidths.TryGetValue(c, w) Then w = _sheet.DefaultColWidth
            ' Converts a width in characters to points by a fixed rule, while Excel's conversion
            ' depends on the Normal font. For example, 8.43 gives 8.43 * 5.25 + 3.75, about 48.0
            ' points.
            Return If(w <= 0, 0, w * 5.25 + 3.75)
        End Function

        Private Function RowPoints(ByVal r As Integer) As Double
            If _sheet.HiddenRows.Contains(r) Then Return 0
            Dim h As Double
            Return If(_sheet.RowHeights.TryGetValue(r, h), h, _sheet.DefaultRowHeight)
        End Function

        Public ReadOnly Property Left As Object
            Get
                Dim p As Double = 0
                For c As Integer = 1 To C1 - 1 : p += ColPoints(c) : Next
                Return p
            End Get
        End Property

        Public ReadOnly Property Top As Object
            Get
                Dim p As Double = 0
                For r As Integer = 1 To R1 - 1 : p += RowPoints(r) : Next
                Return p
            End Get
        End Property

        Public ReadOnly Property Width As Object
            Get
                Dim p As Double = 0
                For c As Integer = C1 To C2 : p += ColPoints(c) : Next
                Return p
            End Get
        End Property

        Public ReadOnly Property Height As Object
            Get
                Dim p As Double = 0
                ' Rows more than 100000 past the first are not counted, so a taller range reports
                ' less height than Excel would.
                For r As Integer = R1 To Math.Min(R2, R1 + 100000) : p += RowPoints(r) : Next
                Return p
            End Get
        End Property
#End Region

        Public Function [Select]() As Object
            ' Only records the selection on the sheet and activates nothing. It also works on a
            ' sheet that is not active, where Excel's Select raises an error.
            _sheet.Selection = Me
            Return True
        End Function

        Public Function Activate() As Object
            _sheet.Selection = Me
            Return True
        End Function
    End Class

    ''' <summary>Format properties of a range (or of a chart series when it has no range).</summary>
    Public MustInherit Class FormatPart
        Private ReadOnly _range As Range
        Private ReadOnly _prefix As String
        Private ReadOnly _own As Dictionary(Of String, Object)

        Friend Sub New(ByVal range As Range, ByVal prefix As String, Optional ByVal own As Dictionary(Of String, Object) = Nothing)
            _range = range
            _prefix = prefix
            _own = own
        End Sub

        Protected Function GetP(ByVal name As String, ByVal dflt As Object) As Object
            If _range Is Nothing Then
                Dim v As Object = Nothing
                Return If(_own.TryGetValue(_prefix & name, v), v, dflt)
            End If
            ' Reads look only at the range's first cell, then its row, column and sheet. So a
            ' range with mixed formats reports the first cell's value, where Excel gives Null.
            Return _range.GetFmt(_prefix & name, dflt)
        End Function

        Protected Sub SetP(ByVal name As String, ByVal value As Object)
            If _range Is Nothing Then _own(_prefix & name) = value Else _range.SetFmt(_prefix & name, value)
        End Sub
    End Class

    Public Class Font
        Inherits FormatPart

        Friend Sub New(ByVal range As Range, Optional ByVal own As Dictionary(Of String, Object) = Nothing)
            MyBase.New(range, "Font.", own)
        End Sub

        Public Property Name As Object
            Get
                Return GetP("Name", "Calibri")
            End Get
            Set(ByVal v As Object)
                SetP("Name", v)
            End Set
        End Property

        Public Property Size As Object
            Get
                Return GetP("Size", 11.0)
            End Get
            Set(ByVal v As Object)
                SetP("Size", v)
            End Set
        End Property

        Public Property Bold As Object
            Get
                Return GetP("Bold", False)
            End Get
            Set(ByVal v As Object)
                SetP("Bold", v)
            End Set
        End Property

        Public Property Italic As Object
            Get
                Return GetP("Italic", False)
            End Get
            Set(ByVal v As Object)
                SetP("Italic", v)
            End Set
        End Property

        Public Property Underline As Object
            Get
                Return GetP("Underline", -4142)
            End Get
            Set(ByVal v As Object)
                SetP("Underline", v)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return GetP("Color", 0.0)
            End Get
            Set(ByVal v As Object)
                SetP("Color", v)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return GetP("ColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(ByVal v As Object)
                SetP("ColorIndex", v)
            End Set
        End Property

        Public Property FontStyle As Object
            Get
                Return GetP("FontStyle", "Regular")
            End Get
            Set(ByVal v As Object)
                SetP("FontStyle", v)
            End Set
        End Property
    End Class

    Public Class Interior
        Inherits FormatPart

        Friend Sub New(ByVal range As Range, Optional ByVal own As Dictionary(Of String, Object) = Nothing)
            MyBase.New(range, "Interior.", own)
        End Sub

        Public Property Color As Object
            Get
                Return GetP("Color", 16777215.0)
            End Get
            Set(ByVal v As Object)
                SetP("Color", v)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return GetP("ColorIndex", XlColorIndex.xlColorIndexNone)
            End Get
            Set(ByVal v As Object)
                SetP("ColorIndex", v)
            End Set
        End Property

        Public Property Pattern As Object
            Get
                Return GetP("Pattern", XlPattern.xlPatternNone)
            End Get
            Set(ByVal v As Object)
                SetP("Pattern", v)
            End Set
        End Property

        Public Property PatternColor As Object
            Get
                Return GetP("PatternColor", 0.0)
            End Get
            Set(ByVal v As Object)
                SetP("PatternColor", v)
            End Set
        End Property

        Public Property PatternColorIndex As Object
            Get
                Return GetP("PatternColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(ByVal v As Object)
                SetP("PatternColorIndex", v)
            End Set
        End Property

        Public Property TintAndShade As Object
            Get
                Return GetP("TintAndShade", 0.0)
            End Get
            Set(ByVal v As Object)
                SetP("TintAndShade", v)
            End Set
        End Property
    End Class

    Public Class Style
        Inherits FormatPart
        Public ReadOnly Property Name As String

        Friend Sub New(ByVal whole As Range, ByVal styleName As String)
            MyBase.New(whole, "")
            Name = styleName
        End Sub

        Public Property WrapText As Object
            Get
                Return GetP("WrapText", False)
            End Get
            Set(ByVal v As Object)
                SetP("WrapText", v)
            End Set
        End Property

        Public Property HorizontalAlignment As Object
            Get
                Return GetP("HorizontalAlignment", XlHAlign.xlHAlignGeneral)
            End Get
            Set(ByVal v As Object)
                SetP("HorizontalAlignment", v)
            End Set
        End Property

        Public Property VerticalAlignment As Object
            Get
                Return GetP("VerticalAlignment", XlVAlign.xlVAlignBottom)
            End Get
            Set(ByVal v As Object)
                SetP("VerticalAlignment", v)
            End Set
        End Property
    End Class

    Public Class Border
        Inherits FormatPart

        Friend Sub New(ByVal range As Range, ByVal index As Integer)
            MyBase.New(range, "Border" & index & ".")
        End Sub

        Public Property LineStyle As Object
            Get
                Return GetP("LineStyle", XlLineStyle.xlLineStyleNone)
            End Get
            Set(ByVal v As Object)
                SetP("LineStyle", v)
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return GetP("Weight", XlBorderWeight.xlThin)
            End Get
            Set(ByVal v As Object)
                SetP("Weight", v)
            End Set
        End Property

        Public Property Color As Object
            Get
                Return GetP("Color", 0.0)
            End Get
            Set(ByVal v As Object)
                SetP("Color", v)
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return GetP("ColorIndex", XlColorIndex.xlColorIndexAutomatic)
            End Get
            Set(ByVal v As Object)
                SetP("ColorIndex", v)
            End Set
        End Property
    End Class

    ''' <summary>Borders(index) gives one edge; the collection's own properties set all edges.</summary>
    Public Class Borders
        Implements IEnumerable
        Private ReadOnly _range As Range
        Private Shared ReadOnly Edges As Integer() = {7, 8, 9, 10, 11, 12}

        Friend Sub New(ByVal range As Range)
            _range = range
        End Sub

        Default Public ReadOnly Property Item(ByVal Index As XlBordersIndex) As Border
            Get
                Return New Border(_range, CInt(Index))
            End Get
        End Property

        Public ReadOnly Property Count As Integer
            Get
                Return Edges.Length
            End Get
        End Property

        Public Property LineStyle As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).LineStyle
            End Get
            Set(ByVal v As Object)
                For Each i As Integer In Edges : Item(CType(i, XlBordersIndex)).LineStyle = v : Next
            End Set
        End Property

        Public Property Weight As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).Weight
            End Get
            Set(ByVal v As Object)
                For Each i As Integer In Edges : Item(CType(i, XlBordersIndex)).Weight = v : Next
            End Set
        End Property

        Public Property Color As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).Color
            End Get
            Set(ByVal v As Object)
                For Each i As Integer In Edges : Item(CType(i, XlBordersIndex)).Color = v : Next
            End Set
        End Property

        Public Property ColorIndex As Object
            Get
                Return Item(XlBordersIndex.xlEdgeLeft).ColorIndex
            End Get
            Set(ByVal v As Object)
                For Each i As Integer In Edges : Item(CType(i, XlBordersIndex)).ColorIndex = v : Next
            End Set
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return Edges.Select(Function(i) Item(CType(i, XlBordersIndex))).ToList().GetEnumerator()
        End Function
    End Class
End Namespace
