' Turns a done count out of a total into a percentage shown on the progress bar and its label.
Imports eSSOnline.Common
Imports Newtonsoft.Json
Imports System.Drawing.Printing

Partial Public Class frmTermReportCardAdvanced
    Inherits System.Windows.Forms.Form


#Region "GLOBAL VARIABLE(S)"
    Private Sub setProgressBar(totCnt As Long, curTot As Long)

        ' totCnt must be nonzero; for example, 3 of 8 gives 37.5.
        Dim perc As Decimal = ((curTot / totCnt) * 100)
        perc = mdlGeneral.ourRound(CDbl(perc))
        pgbTermRC.Value = CInt(perc)
        lblProgressPercentage.Text = mdlGeneral.ourRound(CDbl(perc)) & "%"

    End Sub


#End Region

End Class
