' Stand-in for the enums of Microsoft.Office.Interop.Excel and Microsoft.Office.Core (Excel's
' interop assemblies can't be had here): only the enums and values the program names, with
' Excel's own numbers.

Namespace Microsoft.Office.Core
    Public Enum MsoTriState
        msoTrue = -1
        msoFalse = 0
        msoCTrue = 1
        msoTriStateMixed = -2
        msoTriStateToggle = -3
    End Enum
End Namespace

Namespace Microsoft.Office.Interop.Excel
    ''' <summary>
    ''' Excel's Constants enum has many more members; only these eight are defined here.
    ''' </summary>
    Public Enum Constants
        xlAutomatic = -4105
        xlCenter = -4108
        xlLeft = -4131
        xlRight = -4152
        xlTop = -4160
        xlBottom = -4107
        xlNone = -4142
        xlSolid = 1
    End Enum

    Public Enum XlAxisGroup
        xlPrimary = 1
        xlSecondary = 2
    End Enum

    Public Enum XlAxisType
        xlCategory = 1
        xlValue = 2
        xlSeriesAxis = 3
    End Enum

    Public Enum XlBorderWeight
        xlHairline = 1
        xlThin = 2
        xlMedium = -4138
        xlThick = 4
    End Enum

    Public Enum XlBordersIndex
        xlDiagonalDown = 5
        xlDiagonalUp = 6
        xlEdgeLeft = 7
        xlEdgeTop = 8
        xlEdgeBottom = 9
        xlEdgeRight = 10
        xlInsideVertical = 11
        xlInsideHorizontal = 12
    End Enum

    ''' <summary>
    ''' Excel's XlChartType lists many chart types; only xlColumnClustered is defined here.
    ''' </summary>
    Public Enum XlChartType
        xlColumnClustered = 51
    End Enum

    Public Enum XlColorIndex
        xlColorIndexAutomatic = -4105
        xlColorIndexNone = -4142
    End Enum

    Public Enum XlFileFormat
        xlCSV = 6
        xlWorkbookNormal = -4143
        xlOpenXMLWorkbook = 51
        xlExcel8 = 56
    End Enum

    Public Enum XlFixedFormatQuality
        xlQualityStandard = 0
        xlQualityMinimum = 1
    End Enum

    Public Enum XlFixedFormatType
        xlTypePDF = 0
        xlTypeXPS = 1
    End Enum

    Public Enum XlHAlign
        xlHAlignCenter = -4108
        xlHAlignCenterAcrossSelection = 7
        xlHAlignDistributed = -4117
        xlHAlignFill = 5
        xlHAlignGeneral = 1
        xlHAlignJustify = -4130
        xlHAlignLeft = -4131
        xlHAlignRight = -4152
    End Enum

    Public Enum XlVAlign
        xlVAlignBottom = -4107
        xlVAlignCenter = -4108
        xlVAlignDistributed = -4117
        xlVAlignJustify = -4130
        xlVAlignTop = -4160
    End Enum

    Public Enum XlLineStyle
        xlContinuous = 1
        xlDash = -4115
        xlDot = -4118
        xlDouble = -4119
        xlLineStyleNone = -4142
    End Enum

    Public Enum XlPageOrientation
        xlPortrait = 1
        xlLandscape = 2
    End Enum

    Public Enum XlPaperSize
        xlPaperLetter = 1
        xlPaperLegal = 5
        xlPaperA3 = 8
        xlPaperA4 = 9
        xlPaperA5 = 11
    End Enum

    Public Enum XlPattern
        xlPatternAutomatic = -4105
        xlPatternChecker = 9
        xlPatternLightUp = 14
        xlPatternLightVertical = 12
        xlPatternNone = -4142
        xlPatternSemiGray75 = 10
        xlPatternSolid = 1
    End Enum

    Public Enum XlSaveAsAccessMode
        xlNoChange = 1
        xlShared = 2
        xlExclusive = 3
    End Enum

    Public Enum XlDVType
        xlValidateInputOnly = 0
        xlValidateWholeNumber = 1
        xlValidateDecimal = 2
        xlValidateList = 3
        xlValidateDate = 4
        xlValidateTime = 5
        xlValidateTextLength = 6
        xlValidateCustom = 7
    End Enum
End Namespace
