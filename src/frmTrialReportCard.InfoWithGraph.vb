' Writes a student's personal details into an Excel worksheet as a block of labelled rows and
' returns the last row it wrote, so the caller can continue below it. The block starts seven rows
' below the row passed in. Each detail row merges the label across columns C and D, puts a colon
' in E and the value in F. The guardian row's label depends on guardCaption, and a Father or
' Mother caption adds one shaded row for the other parent. Writing and formatting of some ranges
' is handed to setCellValues, and the date format is set through the form-level workbook wbXl.
Imports Amazon.S3
Imports Amazon.S3.Model
Imports RALLEREL.AwsStorage
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Excel
Imports System.Math
Imports DGVPrinterHelper
Imports GrapeCity.Win.MultiRow
Imports System.Data.SqlClient
Imports System.Drawing.Printing
Partial Public Class frmTrialReportCard
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the last row written. For example, given 10, the name goes on row 17 and the
    ''' guardian on row 22; a Father or Mother caption adds row 23 and returns 23, otherwise 22 is
    ''' returned.
    ''' </summary>
    Private Function studPersonalInfoWithGraph(shXL As Excel.Worksheet, xRowLeft As Integer, ByVal name As String, ByVal admno As String, ByVal className As String, ByVal classNo As String, ByVal dob As String, ByVal guardCaption As String, ByVal gName As String, ByVal mName As String, ByVal fName As String) As Integer
        Dim guardianCaption As String


        xRowLeft = xRowLeft + 7


        ' The name row passes setCellValues this string, which holds the same numbers as the fill
        ' used on the parent rows below. It is cleared before later calls so they get an empty
        ' string instead.
        Dim tempStr As String = " 231, 227, 249"
        setCellValues(shXL, "C" & xRowLeft, "H" & xRowLeft, True, True, 10, True, name, False, tempStr, False)
        xRowLeft = xRowLeft + 1
        tempStr = ""
        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
        shXL.Cells(xRowLeft, 3).Value = "Adm.No."
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = admno
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1
        tempStr = ""

        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
        shXL.Cells(xRowLeft, 3).Value = "Class"
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = className
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1
        tempStr = ""

        shXL.Rows(xRowLeft).RowHeight = 15
        shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
        shXL.Cells(xRowLeft, 3).Value = "Class No."
        shXL.Cells(xRowLeft, 5).Value = ":"
        shXL.Cells(xRowLeft, 6).Value = classNo
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1
        tempStr = ""
        shXL.Rows(xRowLeft).RowHeight = 15

        shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
        shXL.Cells(xRowLeft, 3).Value = "D.O.B."
        shXL.Cells(xRowLeft, 4).Font.Size = 10
        shXL.Cells(xRowLeft, 5).Value = ":"
        ' The dd/mm/yyyy format is applied before dob is written, so Excel shows it as a date in
        ' that order. It is set on wbXl's active sheet rather than through shXL.
        wbXl.ActiveSheet.Range("F" & xRowLeft & ":" & "G" & xRowLeft).NumberFormat = "dd/mm/yyyy ;@"

        setCellValues(shXL, "F" & xRowLeft, "G" & xRowLeft, True, False, 10, False, dob, False, tempStr, False)

        shXL.Cells(xRowLeft, 6).Font.Size = 10
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft

        xRowLeft = xRowLeft + 1
        tempStr = ""
        shXL.Rows(xRowLeft).RowHeight = 15

        shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge

        ' The match ignores case because of ToUpper. Any other caption, including an empty one,
        ' shows "Guardian" and adds no extra parent row. A Nothing caption would throw on ToUpper.
        If guardCaption.ToUpper = "FATHER" Then
            guardianCaption = "Father"
        ElseIf guardCaption.ToUpper = "MOTHER" Then
            guardianCaption = "Mother"
        Else
            guardianCaption = "Guardian"
        End If
        shXL.Cells(xRowLeft, 3).Value = guardianCaption

        shXL.Cells(xRowLeft, 5).Value = ":"
        Dim cultureInfo As New System.Globalization.CultureInfo("en-US", False)
        ' The name is lowercased and then title-cased with en-US rules, so "RAVI KUMAR" becomes
        ' "Ravi Kumar".
        shXL.Cells(xRowLeft, 6).Value = cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(gName))
        ' F through H are merged with wrapping off, so a long name stays on one line across three
        ' columns.
        shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).Merge
        shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).WrapText = False
        shXL.Cells(xRowLeft, 6).HorizontalAlignment = Excel.XlHAlign.xlHAlignLeft
        ' When the father is the guardian, the mother gets her own row, filled with the same
        ' colour numbers as the name row.
        If guardianCaption = "Father" Then
            xRowLeft = xRowLeft + 1
            tempStr = ""
            shXL.Rows(xRowLeft).RowHeight = 15

            shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
            shXL.Cells(xRowLeft, 3).Value = "Mother"
            shXL.Cells(xRowLeft, 5).Value = ":"
            ' An empty mother name leaves the value cell blank.
            If mName = "" Then
                shXL.Cells(xRowLeft, 6).Value = ""

            Else
                shXL.Cells(xRowLeft, 6).Value = cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(mName))

            End If
            shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).Merge
            shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).WrapText = False
            shXL.Range("C" & xRowLeft & ":" & "H" & xRowLeft).Interior.Color = RGB(231, 227, 249)

        End If

        ' When the mother is the guardian, the father gets his own row, shaded the same way.
        If guardianCaption = "Mother" Then
            xRowLeft = xRowLeft + 1
            tempStr = ""
            shXL.Rows(xRowLeft).RowHeight = 15

            shXL.Range("C" & xRowLeft & ":" & "D" & xRowLeft).Merge
            shXL.Cells(xRowLeft, 3).Value = "Father"
            shXL.Cells(xRowLeft, 5).Value = ":"
            If fName = "" Then
                shXL.Cells(xRowLeft, 6).Value = cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(fName))

            Else
                shXL.Cells(xRowLeft, 6).Value = cultureInfo.TextInfo.ToTitleCase(cultureInfo.TextInfo.ToLower(fName))

            End If

            shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).Merge
            shXL.Range("F" & xRowLeft & ":" & "H" & xRowLeft).WrapText = False

            shXL.Range("C" & xRowLeft & ":" & "H" & xRowLeft).Interior.Color = RGB(231, 227, 249)
        End If
        ' The returned row is the guardian row or the extra parent row, whichever was written
        ' last.
        Return xRowLeft
    End Function
End Class
