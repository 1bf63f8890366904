''' <summary>
''' Names the mark entry screens use that no other module declares, with the values their
''' callers expect: frmPeriodicalAssessmentConversion (gcnstGenId, gCnst2, gGen_ASC) and
''' frmTrialMarkEntry (gEnumOptionSubject).
''' </summary>
Module mdlMarkEntryNames
    ''' <summary>The "Select" item of a combo filled with isAddSelect, as gCnstSelect.</summary>
    Public Const gcnstGenId As Long = gCnstSelect
    ''' <summary>ucboFillBySort's sort field and sort type defaults: the list column, ascending.</summary>
    Public Const gCnst2 As String = "2"
    Public Const gGen_ASC As String = "Asc"

    ''' <summary>The option subject combo holds only "Select" when the subject has no options.</summary>
    Public Enum gEnumOptionSubject As Long
        None = gCnstSelect
    End Enum
End Module
