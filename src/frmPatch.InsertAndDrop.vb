' Copies a set of course, subject, assessment, trial and final-setting tables into matching _Temp
' tables, empties the live tables, and drops the _Temp tables. Every statement runs on the form's
' conSchool connection inside the OleDbTransaction the caller passes in. No method here calls
' another, so whoever calls them decides the order in which they run. insertValuesToTables and
' DropTables reuse the form-level strQry and cmd, each statement overwriting the last, while
' DeleteSettings uses locals of the same names. No statement has a WHERE clause, so each one acts
' on a whole table.
Imports System.Data.OleDb
Imports System.Windows.Forms
Imports RALLEREL.EncyrptDecrypt
Imports System.Security.Cryptography
Imports System.Data.SqlClient

Partial Public Class frmPatch
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies every row of twelve live tables into the _Temp table of the same name. Each id column
    ''' is listed on both sides, so id values keep their values and the ids one copy carries still
    ''' match rows in another, for example CoursePartId in USACourseSubject_Temp. Each _Temp table
    ''' must already exist with these columns. A missing table or column makes ExecuteNonQuery
    ''' throw, which ends the method and skips the remaining copies.
    ''' </summary>
    Private Sub insertValuesToTables(ByVal tranObj As OleDbTransaction)
        ' USATrialMaster is copied first because USACourseSubjectTrial_Temp later carries TrialId
        ' values from it. Each later table is copied after the table whose id it carries, so
        ' parents are filled before children.
        strQry = "INSERT INTO USATrialMaster_Temp (TrialId, TrialName) " & _
                                    "SELECT USATrialMaster.TrialId, USATrialMaster.TrialName " & _
                                        "FROM USATrialMaster"
        ' The command must be bound to tranObj because the connection has a pending transaction.
        ' This ties the insert to that transaction, so a commit or rollback covers all twelve
        ' copies.
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACoursePart_Temp (CoursePartId, CourseId, PartId, GradeTypeId, EntryMethod) " & _
                        "SELECT USACoursePart.CoursePartId, USACoursePart.CourseId, USACoursePart.PartId, USACoursePart.GradeTypeId, USACoursePart.EntryMethod " & _
                         "FROM USACoursePart"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACourseSubject_Temp (CourseSubjectId, CoursePartId, SubjectId, SlOrder, ReportCardSubject) " & _
                          "SELECT USACourseSubject.CourseSubjectId, USACourseSubject.CoursePartId, USACourseSubject.SubjectId, " & _
                          "USACourseSubject.SlOrder, USACourseSubject.ReportCardSubject " & _
                          "FROM USACourseSubject"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACourseSubjectAssessment_Temp (CourseSubjectAssessmentId, CourseSubjectId, AssessmentId, " & _
                              "Weightage, AssessmentOrder, ConsiderPromotion) " & _
                              "SELECT USACourseSubjectAssessment.CourseSubjectAssessmentId, USACourseSubjectAssessment.CourseSubjectId , " & _
                              "USACourseSubjectAssessment.AssessmentId , USACourseSubjectAssessment.Weightage, USACourseSubjectAssessment.AssessmentOrder, " & _
                              "USACourseSubjectAssessment.ConsiderPromotion " & _
                              "FROM USACourseSubjectAssessment"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Each trial row carries both a CourseSubjectAssessmentId and a TrialId, so it comes after
        ' the assessment and trial master copies.
        strQry = "INSERT INTO USACourseSubjectTrial_Temp (CourseSubjectTrialId, CourseSubjectAssessmentId, " & _
                              "TermId, TrialId, TrialOrder, MaxMark) " & _
                              "SELECT USACourseSubjectTrial.CourseSubjectTrialId, USACourseSubjectTrial.CourseSubjectAssessmentId, " & _
                              "USACourseSubjectTrial.TermId, USACourseSubjectTrial.TrialId, USACourseSubjectTrial.TrialOrder, " & _
                              "USACourseSubjectTrial.MaxMark " & _
                              "FROM USACourseSubjectTrial"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' USAStudentOptions carries CourseSubjectId, so it only has to follow
        ' USACourseSubject_Temp, not sit next to it.
        strQry = "INSERT INTO USAStudentOptions_Temp (OptionId, AdmissionNo, CourseSubjectId , SubjectId) " &
                                "SELECT USAStudentOptions.OptionId, USAStudentOptions.AdmissionNo, USAStudentOptions.CourseSubjectId , USAStudentOptions.SubjectId " &
                              "FROM USAStudentOptions"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Tool rows point at USACourseSubjectTrial through CourseSubjectTrialId, and the criteria
        ' rows below point at tool rows. That is why these two follow the trial copy, in this
        ' order.
        strQry = "INSERT INTO USACourseSubjectTrialTool_Temp (CourseSubjectTrialToolId,CourseSubjectTrialId,ToolId,MaxMark,ToolOrder) " & _
                              "SELECT USACourseSubjectTrialTool.CourseSubjectTrialToolId,USACourseSubjectTrialTool.CourseSubjectTrialId,USACourseSubjectTrialTool.ToolId,USACourseSubjectTrialTool.MaxMark,USACourseSubjectTrialTool.ToolOrder " & _
                              "FROM USACourseSubjectTrialTool"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACourseSubjectToolCriteria_Temp (CourseSubjectToolCriteriaId, CourseSubjectTrialToolId, " & _
                            "CriteriaId, MaxMark,CriteriaOrder) " & _
                            "SELECT USACourseSubjectToolCriteria.CourseSubjectToolCriteriaId, USACourseSubjectToolCriteria.CourseSubjectTrialToolId, " & _
                            "USACourseSubjectToolCriteria.CriteriaId, USACourseSubjectToolCriteria.MaxMark,USACourseSubjectToolCriteria.CriteriaOrder " & _
                            "FROM USACourseSubjectToolCriteria"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' The periodic assessment pair is tied to CourseId, TermId and AssessmentId rather than to
        ' course subject rows. Its detail table is copied next because each detail row carries a
        ' CoursePeriodicId.
        strQry = "INSERT INTO USACoursePeriodicAssessment_Temp " & _
                      "(CoursePeriodicId, CourseId, TermId, PeriodicAssessmentId, PeriodicOrder,AssessmentId) " & _
                         "SELECT USACoursePeriodicAssessment.CoursePeriodicId, USACoursePeriodicAssessment.CourseId, " & _
                          "USACoursePeriodicAssessment.TermId, USACoursePeriodicAssessment.PeriodicAssessmentId, USACoursePeriodicAssessment.PeriodicOrder,USACoursePeriodicAssessment.AssessmentId " & _
                         "FROM USACoursePeriodicAssessment"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACoursePeriodicAssessmentDet_Temp " & _
                       "(CoursePeriodicDetId, CoursePeriodicId, TrialId,ConvertScore,ConvertFunction) " & _
                          "SELECT USACoursePeriodicAssessmentDet.CoursePeriodicDetId, USACoursePeriodicAssessmentDet.CoursePeriodicId, USACoursePeriodicAssessmentDet.TrialId,USACoursePeriodicAssessmentDet.ConvertScore,USACoursePeriodicAssessmentDet.ConvertFunction " & _
                          "FROM USACoursePeriodicAssessmentDet"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Final settings hang off CourseSubjectAssessmentId, and their detail rows carry
        ' FinalSettingId plus a TrialId, so both come last.
        strQry = "INSERT INTO USACourseFinalSetting_Temp " & _
                            "(FinalSettingId, CourseSubjectAssessmentId, TermId, AvgBestSum, AvgBestCount, SumBestCount) " & _
                            "SELECT USACourseFinalSetting.FinalSettingId, USACourseFinalSetting.CourseSubjectAssessmentId, " & _
                            "USACourseFinalSetting.TermId, USACourseFinalSetting.AvgBestSum, USACourseFinalSetting.AvgBestCount, " & _
                            "USACourseFinalSetting.SumBestCount " & _
                            "FROM USACourseFinalSetting"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "INSERT INTO USACourseFinalSettingDet_Temp " & _
                           "(FinalSettingDetId, FinalSettingId, TrialId) " & _
                           "SELECT USACourseFinalSettingDet.FinalSettingDetId, USACourseFinalSettingDet.FinalSettingId, " & _
                           "USACourseFinalSettingDet.TrialId " & _
                           "FROM USACourseFinalSettingDet"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

    End Sub
    ''' <summary>
    ''' Drops the twelve _Temp tables in the same order insertValuesToTables filled them. Each DROP
    ''' fails if its table is absent, and that exception stops the method, leaving the later _Temp
    ''' tables in place.
    ''' </summary>
    Private Sub DropTables(ByVal tranObj As OleDbTransaction)
        strQry = "DROP TABLE USATrialMaster_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACoursePart_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseSubject_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseSubjectAssessment_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseSubjectTrial_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USAStudentOptions_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseSubjectTrialTool_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseSubjectToolCriteria_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACoursePeriodicAssessment_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACoursePeriodicAssessmentDet_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseFinalSetting_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DROP TABLE USACourseFinalSettingDet_Temp "
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()
    End Sub
    ''' <summary>
    ''' Empties the twelve live tables in the reverse of the copy order, child tables first. Where
    ''' relationships are enforced, this means no row is removed while a row in another table still
    ''' carries its id. For example, USACourseFinalSettingDet is cleared before
    ''' USACourseFinalSetting, whose FinalSettingId it holds. DELETE table.* FROM table is the
    ''' Access (Jet) SQL form for removing all rows.
    ''' </summary>
    Private Sub DeleteSettings(ByVal tranObj As OleDbTransaction)
        ' These locals shadow the form-level cmd and strQry, so this method leaves the shared
        ' fields unchanged.
        Dim cmd As OleDbCommand
        Dim strQry As String
        cmd = New OleDbCommand
        strQry = "DELETE USACourseFinalSettingDet.*" & vbCrLf &
                                    "FROM USACourseFinalSettingDet"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACourseFinalSetting.*" & vbCrLf &
                                   "FROM USACourseFinalSetting"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACoursePeriodicAssessmentDet.*" & vbCrLf &
                                    "FROM USACoursePeriodicAssessmentDet"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' USACoursePeriodicAssessment is cleared only after its detail rows, which carry
        ' CoursePeriodicId.
        strQry = "DELETE USACoursePeriodicAssessment.*" & vbCrLf &
                                    "FROM USACoursePeriodicAssessment"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Criteria rows carry CourseSubjectTrialToolId, so they go before the tool rows on the
        ' next delete.
        strQry = " DELETE USACourseSubjectToolCriteria.*" & vbCrLf &
                                   "FROM USACourseSubjectToolCriteria"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACourseSubjectTrialTool.*" & vbCrLf &
                                    "FROM USACourseSubjectTrialTool"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Student options are cleared before USACourseSubject, whose CourseSubjectId they carry,
        ' keeping the reversed copy order.
        strQry = "DELETE USAStudentOptions.*" & vbCrLf &
                                    "FROM USAStudentOptions"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACourseSubjectTrial.*" & vbCrLf &
                                    "FROM USACourseSubjectTrial"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' Assessments are removed only once the trial and final-setting rows that carry
        ' CourseSubjectAssessmentId are already gone.
        strQry = "DELETE USACourseSubjectAssessment.*" & vbCrLf &
                                    "FROM USACourseSubjectAssessment"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACourseSubject.*" & vbCrLf &
                                    "FROM USACourseSubject"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        strQry = "DELETE USACoursePart.*" & vbCrLf &
                                    "FROM USACoursePart"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

        ' USATrialMaster is cleared last because USACourseSubjectTrial,
        ' USACoursePeriodicAssessmentDet and USACourseFinalSettingDet all carry its TrialId, and
        ' they are already empty at this point.
        strQry = "DELETE USATrialMaster.*" & vbCrLf &
                                    "FROM USATrialMaster"
        cmd = New OleDbCommand(strQry, conSchool, tranObj)
        cmd.ExecuteNonQuery()

    End Sub
End Class
