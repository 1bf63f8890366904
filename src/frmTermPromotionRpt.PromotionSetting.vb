' Reads the promotion method stored for the course chosen in cboCourse and turns its numeric code
' into a label, recording whether promotion is judged per subject; the result reports whether a
' setting row was found.
Partial Public Class frmTermPromotionRpt
    Inherits System.Windows.Forms.Form

    Private Function setPromotionSetting() As Boolean
        Dim dtbTemp As New DataTable
        Dim strSQL As String
        strSQL = "SELECT PromotionMethod FROM USACoursePromotionSetting " & _
                "WHERE CourseId=" & cboCourse.SelectedValue
        dtbTemp = getDataTable(strSQL, conSchool, Nothing)
        If dtbTemp.Rows.Count > 0 Then
            ' promotionMethod first holds the raw stored code, and a matching branch replaces it
            ' with a label; a code matching no branch keeps the raw value and leaves
            ' subjectWisePromotionMethod unchanged.
            promotionMethod = dtbTemp.Rows(0)("PromotionMethod")
            If promotionMethod = Val(genumPromotionMethod.proMtOverAll) Then
                promotionMethod = "OverAll"
                subjectWisePromotionMethod = False
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalandTerminal) Then
                promotionMethod = "Internal+Terminal"
                subjectWisePromotionMethod = True
            ElseIf promotionMethod = Val(genumPromotionMethod.proMtInternalorTerminal) Then
                promotionMethod = "Internal/Terminal"
                subjectWisePromotionMethod = True
            End If
            setPromotionSetting = True
        Else
            ' Without a row, both fields keep their previous values.
            setPromotionSetting = False
        End If
    End Function

End Class
