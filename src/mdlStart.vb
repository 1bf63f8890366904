Module mdlStart

    Enum gEnumObjectType
        uMenuBar
        uMenu
        uSubMenu
        uPage
    End Enum

    Enum gEnumAction
        SaveAction = 3
        EditAction = 1
        DeleteAction = 2
    End Enum

    Enum eUserLevel
        uMenu = 1
        uPage
    End Enum

    Enum genumRemarksCategory
        RmCatTrial = 1
        RmCatPeriodAssessment = 2
        RmCatTerm = 3
        RmCatFinal = 4
    End Enum

    ' term 1  will be promoted to the higher class only if the candidate has passed all subject in both internal and external administration examination.  Regular subjects:   Each of the  12 subjects shall be valued  out of 100 marks and each of these subjects shall be considered for meeting the pass marks like this, Term 2 Marksheet :  Internal assessment :    22 marks + Periodical assessment  :    8 marks  ,  Term 1  Marksheet :  Internal assessment :    8 marks + periodical assessment :    2 marks External assessment2019(Term1) - Term 2(Term 2), ( 1st internal assessment  : 3 marks, 2nd internal assessment  : 2 marks, 3rd internal assessment  : 2 marks, other assessment : 20 marks but max = 15 marks) term 3 ( peroidic test (required) - 10 marks, note book submission - 5 marks, subject enrichment - 5 marks, Half early external assessment - 80 points)
    'Annual Settlement 2019-2020: Terminal assessment ( 27 periodic test (required) - 25 marks = 2 periodic test 7.5 marks + 1 periodic test 10 marks, note book submission - 5 marks, subject enrichment - 5 marks, Annual assessment - 140 marks * 80 /100 = 112 marks ) Co-scholastic activity 225 marks ==> 2.5 grade in each activity * 9 = 22.5 marks Note :: Qualifying marks = 90 / 100 = each subject and activity = required in both internal and external assessment 80 / 100 (Annual Examination Mark = Earlier Point : 200 + Which earlier mark is less, taken as the mark from the annual examination mark obtained = maximum three,) minimum = 60 now two Periodic Submission and book maximum 3 marks, (Nottebook Submission - 2 + subject enrichment - 1)===> With Previous Year Mark make for internal and external assessment is 140 (previous mark 60 + 80 for two terms earlier mark from last year),  if 1 point of exams is 200 marks ===> Annual Examination Mark : (later mark - earlier mark) * 0.20 + 10 = Marks Annual Examination Mark > 200 = 100 100 marks of Annual Examination Mark , minimum mark = 60, maximum 90 < 0.9 * 100 = 90
    ''' <summary>
    ''' 2018-2019: academic yr wise, if prev yr uses point based grading system then current yr is also point based 
    ''' else  current yr uses marking system. Applyingl to external evaluation and summative assessment
    ''' 2019-2020:  term wise , if prev term uses point based grading system then current trm is also point based 
    ''' else  current yr uses marking system
    ''' </summary>
    Public glsNewTabulationMethod As Boolean
    Public gcnstPart1Id As Byte = 1
    Public gcnstPart2Id As Byte = 2
    Public gcnstPart3Id As Byte = 3
    Public gcnstPart1 As String = "Part-1"
    Public gcnstPart2 As String = "Part-2"
    Public gcnstPart3 As String = "Part-3"

    Public gcnstTerm1Id As Byte = 1
    Public gcnstTerm2Id As Byte = 2
    Public gcnstTerm3Id As Byte = 3
    Public gcnstThreePointScaleId As Byte = 1
    Public gcnstFifthPointScaleId As Byte = 2
    Public gcnstEightPointScaleId As Byte = 3

    Public gcnstPeriodicalTestId As Byte = 1
    Public gcnstNoteBookSubmissionId As Byte = 2
    Public gcnstSubjectEnrichmentActivityId As Byte = 3
    Public gcnstHalfYearlyExamId As Byte = 4
    Public gcnstAnnualExamId As Byte = 5
    Public gcnstCoScholasticId As Byte = 6
    ' 2019-2020 New
    Public gcnstPenPaperTestId As Byte = 7
    Public gcnstMultipleAssessmentId As Byte = 8
    Public gcnstPortfolioId As Byte = 9
    Public gcnstEnglishId As Byte = 1
    Public gcnstLanguage2Id As Byte = 2
    Public gcnstLanguage3Id As Byte = 3
    Public gcnstMathematicsId As Byte = 4
    Public gcnstScienceId As Byte = 5
    Public gcnstSocialScienceId As Byte = 6
    'Language 2 Subjects
    Public gcnstHindiId As Byte = 7
    Public gcnstMalayalamId As Byte = 8
    Public gcnstSanskritId As Byte = 9
    Public gcnstArabicId As Byte = 10
    Public gcnstUrduId As Byte = 11
    'Co-scholastic activites
    Public gcnstWorkEducationId As Byte = 12
    Public gcnstArtEducationId As Byte = 13
    Public gcnstHealthAndPhysicalEducationId As Byte = 14
    Public gcnstDisciplineId As Byte = 15
    'Course
    Public gcnstCourseZero As String = "0"
    Public gcnstCourseLKG As String = "LKG"
    Public gcnstCourseUKG As String = "UKG"
    Public gcnstCourseONE As String = "1"
    Public gcnstCourseTwo As String = "2"
    Public gcnstCourseThree As String = "3"
    Public gcnstCourseFour As String = "4"
    Public gcnstCourseFive As String = "5"
    Public gcnstCourseSix As String = "6"
    Public gcnstCourseSeven As String = "7"
    Public gcnstCourseEight As String = "8"
    Public gcnstCourseNine As String = "9"
    Public gcnstCourseTen As String = "10"
    Public gcnstCoursePlusOne As String = "11"
    Public gcnstCoursePlusTwo As String = "12"

    'Cnst Trial IDs
    Public gcnstWETrialId As Byte = 101
    Public gcnstAETrialId As Byte = 102
    Public gcnstHPETrialId As Byte = 103
    Public gcnstDisciplineTrialId As Byte = 104
    Public gcnstPT1TrialId As Byte = 105
    Public gcnstPT2TrialId As Byte = 106
    Public gcnstPT3TrialId As Byte = 107
    Public gcnstNBS1TrialId As Byte = 108
    Public gcnstSEA1TrialId As Byte = 109
    Public gcnstHalfYearlyExamTrialId As Byte = 110
    Public gcnstAnnualExamTrialId As Byte = 111
    Public gcnstPPT1TrialId As Int64 = 501
    Public gcnstPPT2TrialId As Int64 = 502
    Public gcnstPPT3TrialId As Int64 = 503
    Public gcnstMA1TrialId As Int64 = 504
    Public gcnstMA2TrialId As Int64 = 505
    Public gcnstMA3TrialId As Int64 = 506
    Public gcnstPF1TrialId As Int64 = 507
    Public gSelectStringId As String = String.Empty
    Public gSelectStringCol As String = String.Empty
    Public gSelectStringCol1 As String = String.Empty
    Public gSelectStringCol2 As String = String.Empty
    Public gSelectStringCol3 As String = String.Empty
    Public gSelectStringCol4 As String = String.Empty
    Public gSelectStringCol5 As String = String.Empty
    Public gSelectStringCol6 As String = String.Empty
    Public gSelectStringCol7 As String = String.Empty
    Public gSelectStringCol8 As String = String.Empty
    Public gSelectStringCol9 As String = String.Empty
    Public gSelectStringCol10 As String = String.Empty
    Public Enum genumPromotionMethod
        proMtOverAll = 1
        proMtInternalandTerminal = 2
        proMtInternalorTerminal = 3
    End Enum
    Public gSchoolFirstName As String
    Public gSchoolSecondName As String
    Public gSchoolPlace As String

    Public gSelCustomFormatID As Integer = -1

    Public gcnstDtpMinDate As Date = CDate("01/Jan/1980")
    Public gls2019TabulationMethd As String = "2019-2020"
    Public glsOldTabulationMethod As String = "2018-2019"
    Public gls2019AcademicYr As String = "2019"
    Public prnDir As String 'A safe directory for storing reports
    'Security Class
    Public gServerName As String
    Public gDataPath As String
    Public gIsServer, gIsIndependentLogin, gIsProgrammer As Boolean
    Public gLoginUserId As Long
    Public gLoginUserName As String
    Public gLoginUserPowerId As Long
    Public gPhotoPath As String
    Public gMachineName As String
    Public gISSMSOption As Boolean
    Public gISWebConnectivity As Boolean

    Public gAcademicYearID As Integer
    Public gAcademicYearDesc As String
    Public gTranDate As String

    Public gSelectReturnId As Long

    Public Const gCnstAppName = "RALLEREL"
    Public Const gCnstInitialState As Long = -1
    Public Const gCnstProgrammerPwd As String = ChrW(127) & "Œ}o‹Œ{x|‰"
    Public Const gCnstReservedIdLimit As Long = 100
    Public Const gCnstAdministratorId = 1
    Public Const gSchoolPassword As String = "§šj"
    Public Const gRegPassword As String = "§ši"
    Public Const gCnstAuthorized As String = "z†‰‰|z‹"
    Public Const gCnstUnAutherized As String = "Ž‰†…~"

    Public Const gCnstTrue As String = "‹‰Œ|"
    Public Const gCnstFalse As String = "}xƒŠ|"
    'Constants for comboitem Select
    Public Const gCnstSelect As Long = -99999
    Public Const gSelectNoId As Long = gCnstSelect
    Public Const gCnstAll As Long = -9999
    Public Const gCnstCustom As Long = -9998
    Public Const gCnstBlank As Long = -9997
    Public Const gCnstNonBlank As Long = -9996

    Public isAuthenticatedUser As String
    Public strAction As String

End Module
