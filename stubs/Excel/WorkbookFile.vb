' Stand-in part of Excel (a host program that can't be had here): writes a workbook as an
' OpenXML (.xlsx) file and reads one back, through DocumentFormat.OpenXml. Values, formulas,
' sheet names, merges, column widths and row heights go to the file; other formats stay in memory.

Imports System.Globalization
Imports DocumentFormat.OpenXml.Packaging
Imports S = DocumentFormat.OpenXml.Spreadsheet

Namespace Microsoft.Office.Interop.Excel

    ''' <summary>
    ''' Saves and loads the workbook kept in memory: Write turns each sheet's cell values, formulas,
    ''' sizes, hidden rows and columns and merges into an OpenXML package, and Read fills a book
    ''' back from such a package or from delimited text. Every Date value is written with one
    ''' short-date style, whatever number format it had, whereas Excel saves each cell's own format.
    ''' PdfFile stands in for Excel's PDF export and prints only cell text.
    ''' </summary>
    Friend NotInheritable Class WorkbookFile

        ''' <summary>An optional argument that was really passed (not Nothing, not Missing.Value).</summary>
        Friend Shared Function Given(ByVal arg As Object) As Boolean
            Return arg IsNot Nothing AndAlso Not TypeOf arg Is System.Reflection.Missing
        End Function

        ''' <summary>Writes the workbook as OpenXML whatever the extension (.xls too), as Excel 2007+ content.</summary>
        Friend Shared Sub Write(ByVal book As Workbook, ByVal path As String)
            If IO.File.Exists(path) Then IO.File.Delete(path)
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Create(path, DocumentFormat.OpenXml.SpreadsheetDocumentType.Workbook)
                Dim wbp As WorkbookPart = doc.AddWorkbookPart()
                wbp.Workbook = New S.Workbook()
                wbp.AddNewPart(Of WorkbookStylesPart)().Stylesheet = New S.Stylesheet(
                    New S.Fonts(New S.Font()),
                    New S.Fills(New S.Fill(New S.PatternFill With {.PatternType = S.PatternValues.None}), New S.Fill(New S.PatternFill With {.PatternType = S.PatternValues.Gray125})),
                    New S.Borders(New S.Border()),
                    New S.CellFormats(New S.CellFormat(), New S.CellFormat With {.NumberFormatId = 14UI, .ApplyNumberFormat = True}))
                Dim sheets As S.Sheets = wbp.Workbook.AppendChild(New S.Sheets())
                Dim id As UInteger = 1
                For Each ws As Worksheet In book.Sheets.List
                    Dim wsp As WorksheetPart = wbp.AddNewPart(Of WorksheetPart)()
                    Dim x As New S.Worksheet()
                    If ws.ColWidths.Count > 0 OrElse ws.HiddenCols.Count > 0 Then
                        Dim cols As New S.Columns()
                        For Each c As Integer In ws.ColWidths.Keys.Union(ws.HiddenCols).OrderBy(Function(k) k)
                            Dim w As Double
                            If Not ws.ColWidths.TryGetValue(c, w) Then w = ws.DefaultColWidth
                            cols.Append(New S.Column With {.Min = CUInt(c), .Max = CUInt(c), .Width = w, .CustomWidth = True, .Hidden = ws.HiddenCols.Contains(c)})
                        Next
                        x.Append(cols)
                    End If
                    Dim rows As New SortedDictionary(Of Integer, S.Row)
                    For Each r As Integer In ws.RowHeights.Keys.Union(ws.HiddenRows)
                        Dim h As Double
                        If Not ws.RowHeights.TryGetValue(r, h) Then h = ws.DefaultRowHeight
                        rows(r) = New S.Row With {.RowIndex = CUInt(r), .Height = h, .CustomHeight = True, .Hidden = ws.HiddenRows.Contains(r)}
                    Next
                    For Each kv As KeyValuePair(Of Long, CellData) In ws.Cellz.Where(Function(k) k.Value.Value IsNot Nothing).OrderBy(Function(k) k.Key)
                        Dim r As Integer = CInt(kv.Key \ 16385)
                        If Not rows.ContainsKey(r) Then rows(r) = New S.Row With {.RowIndex = CUInt(r)}
                        rows(r).Append(MakeCell(Range.ColumnLetters(CInt(kv.Key Mod 16385)) & r, kv.Value.Value))
                    Next
                    Dim sd As New S.SheetData()
                    For Each rowPair As KeyValuePair(Of Integer, S.Row) In rows
                        sd.Append(rowPair.Value)
                    Next
                    x.Append(sd)
                    If ws.Merges.Count > 0 Then
                        Dim mc As New S.MergeCells()
                        For Each m As Integer() In ws.Merges
                            mc.Append(New S.MergeCell With {.Reference = Range.ColumnLetters(m(1)) & m(0) & ":" & Range.ColumnLetters(m(3)) & m(2)})
                        Next
                        x.Append(mc)
                    End If
                    wsp.Worksheet = x
                    sheets.Append(New S.Sheet With {.Id = wbp.GetIdOfPart(wsp), .SheetId = id, .Name = ws.Name})
                    id += 1UI
                Next
                wbp.Workbook.Save()
            End Using
        End Sub

        Private Shared Function MakeCell(ByVal ref As String, ByVal v As Object) As S.Cell
            Dim c As New S.Cell With {.CellReference = ref}
            If TypeOf v Is Boolean Then
                c.DataType = S.CellValues.Boolean
                c.CellValue = New S.CellValue(If(CBool(v), "1", "0"))
            ElseIf TypeOf v Is Date Then
                c.StyleIndex = 1UI
                c.CellValue = New S.CellValue(CDate(v).ToOADate().ToString("R", CultureInfo.InvariantCulture))
            ElseIf TypeOf v Is Double Then
                c.CellValue = New S.CellValue(CDbl(v).ToString("R", CultureInfo.InvariantCulture))
            ElseIf TypeOf v Is String AndAlso CStr(v).StartsWith("=") AndAlso CStr(v).Length > 1 Then
                c.CellFormula = New S.CellFormula(CStr(v).Substring(1))
            Else
                Dim txt As String = New String(Convert.ToString(v, CultureInfo.InvariantCulture).Where(Function(ch) ch >= " "c OrElse ch = vbTab OrElse ch = vbLf OrElse ch = vbCr).ToArray())
                c.DataType = S.CellValues.InlineString
                c.InlineString = New S.InlineString(New S.Text(txt) With {.Space = DocumentFormat.OpenXml.SpaceProcessingModeValues.Preserve})
            End If
            Return c
        End Function

        ''' <summary>Reads an OpenXML workbook (whatever its extension) into the book: sheets, values, merges, sizes.
        ''' A file that is not a zip package is read as comma- or tab-separated text into one sheet.</summary>
        Friend Shared Sub Read(ByVal book As Workbook, ByVal path As String)
            ' Mono's File.Exists takes "\" as part of a name, though its file streams (with MONO_IOMAP) read it as a separator.
            If Not IO.File.Exists(path) AndAlso Not IO.File.Exists(path.Replace("\"c, IO.Path.DirectorySeparatorChar)) Then Throw New IO.FileNotFoundException("'" & path & "' could not be found.", path)
            Dim head(1) As Byte
            Using fs As IO.FileStream = IO.File.OpenRead(path)
                fs.Read(head, 0, 2)
            End Using
            ' Any file without the zip signature is read as delimited text, so a binary .xls that
            ' Excel itself would open is loaded here as lines of text.
            If head(0) <> AscW("P"c) OrElse head(1) <> AscW("K"c) Then
                Dim ws As Worksheet = book.Sheets.AddSheet(Nothing, Nothing, IO.Path.GetFileNameWithoutExtension(path))
                Dim lines As String() = IO.File.ReadAllLines(path)
                For i As Integer = 0 To lines.Length - 1
                    ' Each line is split on every comma (or every tab) and only the outer quotes
                    ' are trimmed, so a quoted field that holds a comma becomes two cells, where
                    ' Excel's CSV import keeps it as one.
                    Dim parts As String() = lines(i).Split(If(lines(i).Contains(vbTab), vbTab(0), ","c))
                    For j As Integer = 0 To parts.Length - 1
                        Dim cell As New Range(ws, i + 1, j + 1, i + 1, j + 1)
                        cell.Value = parts(j).Trim(""""c)
                    Next
                Next
                Exit Sub
            End If
            Using doc As SpreadsheetDocument = SpreadsheetDocument.Open(If(IO.File.Exists(path), path, path.Replace("\"c, IO.Path.DirectorySeparatorChar)), False)
                Dim wbp As WorkbookPart = doc.WorkbookPart
                Dim sst As S.SharedStringTable = If(wbp.SharedStringTablePart Is Nothing, Nothing, wbp.SharedStringTablePart.SharedStringTable)
                Dim strings As List(Of String) = If(sst Is Nothing, New List(Of String), sst.Elements(Of S.SharedStringItem)().Select(Function(e) e.InnerText).ToList())
                Dim dateStyles As New HashSet(Of UInteger)
                If wbp.WorkbookStylesPart IsNot Nothing AndAlso wbp.WorkbookStylesPart.Stylesheet.CellFormats IsNot Nothing Then
                    Dim customDates As New HashSet(Of UInteger)
                    If wbp.WorkbookStylesPart.Stylesheet.NumberingFormats IsNot Nothing Then
                        For Each nf As S.NumberingFormat In wbp.WorkbookStylesPart.Stylesheet.NumberingFormats.Elements(Of S.NumberingFormat)()
                            Dim code As String = nf.FormatCode.Value.ToLowerInvariant()
                            If code.Contains("yy") OrElse code.Contains("dd") OrElse code.Contains("mmm") Then customDates.Add(nf.NumberFormatId.Value)
                        Next
                    End If
                    Dim i As UInteger = 0
                    For Each cf As S.CellFormat In wbp.WorkbookStylesPart.Stylesheet.CellFormats.Elements(Of S.CellFormat)()
                        Dim n As UInteger = If(cf.NumberFormatId Is Nothing, 0UI, cf.NumberFormatId.Value)
                        If (n >= 14 AndAlso n <= 22) OrElse (n >= 45 AndAlso n <= 47) OrElse customDates.Contains(n) Then dateStyles.Add(i)
                        i += 1UI
                    Next
                End If
                For Each sh As S.Sheet In wbp.Workbook.Sheets.Elements(Of S.Sheet)()
                    Dim ws As Worksheet = book.Sheets.AddSheet(Nothing, Nothing, sh.Name.Value)
                    Dim x As S.Worksheet = CType(wbp.GetPartById(sh.Id.Value), WorksheetPart).Worksheet
                    For Each col As S.Column In x.Descendants(Of S.Column)()
                        For c As UInteger = col.Min.Value To col.Max.Value
                            If col.Width IsNot Nothing Then ws.ColWidths(CInt(c)) = col.Width.Value
                            If col.Hidden IsNot Nothing AndAlso col.Hidden.Value Then ws.HiddenCols.Add(CInt(c))
                        Next
                    Next
                    For Each row As S.Row In x.Descendants(Of S.Row)()
                        If row.RowIndex Is Nothing Then Continue For
                        If row.Height IsNot Nothing AndAlso row.CustomHeight IsNot Nothing AndAlso row.CustomHeight.Value Then ws.RowHeights(CInt(row.RowIndex.Value)) = row.Height.Value
                        If row.Hidden IsNot Nothing AndAlso row.Hidden.Value Then ws.HiddenRows.Add(CInt(row.RowIndex.Value))
                    Next
                    For Each c As S.Cell In x.Descendants(Of S.Cell)()
                        If c.CellReference Is Nothing Then Continue For
                        Dim v As Object = CellValueOf(c, strings, dateStyles)
                        If v Is Nothing Then Continue For
                        Dim rc As Integer() = Range.BoxOf(ws, c.CellReference.Value)
                        ws.Cellz(Worksheet.Key(rc(0), rc(1))) = New CellData With {.Value = v}
                    Next
                    For Each m As S.MergeCell In x.Descendants(Of S.MergeCell)()
                        ws.Merges.Add(Range.BoxOf(ws, m.Reference.Value))
                    Next
                Next
            End Using
        End Sub

        Private Shared Function CellValueOf(ByVal c As S.Cell, ByVal strings As List(Of String), ByVal dateStyles As HashSet(Of UInteger)) As Object
            Dim text As String = If(c.CellValue Is Nothing, Nothing, c.CellValue.Text)
            Dim t As S.CellValues = If(c.DataType Is Nothing, S.CellValues.Number, c.DataType.Value)
            If t = S.CellValues.InlineString Then Return If(c.InlineString Is Nothing, Nothing, c.InlineString.InnerText)
            If text Is Nothing Then
                If c.CellFormula IsNot Nothing Then Return "=" & c.CellFormula.Text
                Return Nothing
            End If
            Select Case t
                Case S.CellValues.SharedString : Return strings(CInt(text))
                Case S.CellValues.Boolean : Return text = "1" OrElse text.ToLowerInvariant() = "true"
                Case S.CellValues.Date : Return Date.Parse(text, CultureInfo.InvariantCulture)
                Case S.CellValues.Number
                    Dim d As Double = Double.Parse(text, NumberStyles.Float, CultureInfo.InvariantCulture)
                    If c.StyleIndex IsNot Nothing AndAlso dateStyles.Contains(c.StyleIndex.Value) Then Return Date.FromOADate(d)
                    Return d
                Case Else : Return text
            End Select
        End Function
    End Class

    ''' <summary>ExportAsFixedFormat: a plain PDF of each sheet's cell text, row by row (no layout).</summary>
    Friend NotInheritable Class PdfFile

        Friend Shared Sub Write(ByVal sheets As List(Of Worksheet), ByVal path As String)
            ' Every page is A4 portrait with 9-point Helvetica and at most 64 lines, with cells
            ' joined by two spaces, whatever the sheet's PageSetup, print area, page breaks or
            ' column widths say, whereas Excel lays out its export by those settings.
            Const linesPerPage As Integer = 64
            ' Each sheet starts a new page; empty rows are left out.
            Dim pageLines As New List(Of List(Of String))
            For Each ws As Worksheet In sheets
                Dim u As Range = ws.UsedRange
                Dim lines As New List(Of String)
                For r As Integer = u.R1 To u.R2
                    Dim cells As New List(Of String)
                    For c As Integer = u.C1 To u.C2
                        cells.Add(CStr(New Range(ws, r, c, r, c).Text))
                    Next
                    Dim line As String = String.Join("  ", cells).TrimEnd()
                    If line <> "" Then lines.Add(line)
                Next
                For i As Integer = 0 To Math.Max(0, lines.Count - 1) Step linesPerPage
                    pageLines.Add(lines.Skip(i).Take(linesPerPage).ToList())
                Next
            Next
            If pageLines.Count = 0 Then pageLines.Add(New List(Of String))
            Dim pages As Integer = pageLines.Count
            Dim objs As New List(Of String)
            objs.Add("<< /Type /Catalog /Pages 2 0 R >>")
            objs.Add("<< /Type /Pages /Kids [" & String.Join(" ", Enumerable.Range(0, pages).Select(Function(p) (4 + 2 * p) & " 0 R")) & "] /Count " & pages & " >>")
            objs.Add("<< /Type /Font /Subtype /Type1 /BaseFont /Helvetica /Encoding /WinAnsiEncoding >>")
            For p As Integer = 0 To pages - 1
                Dim sb As New Text.StringBuilder("BT /F1 9 Tf 12 TL 36 806 Td" & vbLf)
                For Each l As String In pageLines(p)
                    sb.Append("(" & l.Replace("\", "\\").Replace("(", "\(").Replace(")", "\)").Replace(vbCr, " ").Replace(vbLf, " ") & ") Tj T*" & vbLf)
                Next
                sb.Append("ET")
                objs.Add("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 595 842] /Resources << /Font << /F1 3 0 R >> >> /Contents " & (5 + 2 * p) & " 0 R >>")
                objs.Add("<< /Length " & Latin1.GetByteCount(sb.ToString()) & " >>" & vbLf & "stream" & vbLf & sb.ToString() & vbLf & "endstream")
            Next
            Using ms As New IO.MemoryStream
                Dim put As Action(Of String) = Sub(s As String)
                                                   Dim b As Byte() = Latin1.GetBytes(s)
                                                   ms.Write(b, 0, b.Length)
                                               End Sub
                put("%PDF-1.4" & vbLf)
                Dim offsets As New List(Of Long)
                For i As Integer = 0 To objs.Count - 1
                    offsets.Add(ms.Position)
                    put((i + 1) & " 0 obj" & vbLf & objs(i) & vbLf & "endobj" & vbLf)
                Next
                Dim xref As Long = ms.Position
                put("xref" & vbLf & "0 " & (objs.Count + 1) & vbLf & "0000000000 65535 f " & vbLf)
                For Each o As Long In offsets
                    put(o.ToString("0000000000") & " 00000 n " & vbLf)
                Next
                put("trailer" & vbLf & "<< /Size " & (objs.Count + 1) & " /Root 1 0 R >>" & vbLf & "startxref" & vbLf & xref & vbLf & "%%EOF" & vbLf)
                IO.File.WriteAllBytes(path, ms.ToArray())
            End Using
        End Sub

        ' WinAnsi text: characters outside Latin-1 become "?".
        Private Shared ReadOnly Latin1 As Text.Encoding = Text.Encoding.GetEncoding("iso-8859-1", New Text.EncoderReplacementFallback("?"), New Text.DecoderReplacementFallback("?"))
    End Class
End Namespace
