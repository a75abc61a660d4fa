' Holds the shared state of the VBelt code: the database connection, the chosen standard and
' section text, helper objects built from one password constant, localized captions and messages,
' and the guide form flags. modFillArrays reads Dbconnection, StdChoosen, strSection and
' regionalObj from here. Dbconnection is declared but not created in this module, so it must be
' set before any fill routine runs.
Imports SEERCommon
Imports System.Data.SQLite
Namespace VBelt
Module modIOVariables

#Region "  ---------------------------------------------------------- IMAGES "

    Public EditFlag As Boolean
#End Region

#Region "  ---------------------------------------------------------- Paths "
    Public Const SEER_Help_CHM As String = "SEER_Help.chm"

    ''' <summary>
    ''' The same constant is passed to all three helper constructors below.
    ''' </summary>
    Public Const SEER_Password As String = "<SEER_PASSWORD>"

    ''' <summary>
    ''' These module fields are created the first time the module is used, so the helpers exist
    ''' before any routine that calls them.
    ''' </summary>
    Public dbObj As New SEERDataBaseClass(SEER_Password)
    Public regObj As New SEERRegistryClass(SEER_Password)
    ''' <summary>
    ''' FillArrayBeltPitchLength passes the ending belt length through this object before using it
    ''' as a query parameter.
    ''' </summary>
    Public regionalObj As New SEERReginalSetttingsClass(SEER_Password)

    'Database-variables
    Public Dbconnection As SQLiteConnection
    'Menu-Selections, User-Inputs
    Public StdChoosen As Short
    ''' <summary>
    ''' Starts at 1, not 0.
    ''' </summary>
    Public CurrentPulleyNumber As Short = 1
    Public AssemblyBeginErr As String
    Public PartFileErr1 As String
    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errGeneric As String

    ''' <summary>
    ''' FillArraySections appends this text to each section 1 name when StdChoosen is 1 or 2.
    ''' </summary>
    Public strSection As String

#End Region ''------End of Region Paths

#Region "  ---------------------------------------------------------- for Miscellaneous forms "
    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String
#End Region ''-----  End Region for Miscellaneous forms 
    '------------------------- Region for Font
#Region "  ---------------------------------------------------------- for Fonts"

    Public Font_Name As String
    Public Font_Size As Single
#End Region '-Font Region Ends'

    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    Public ButtonClose As String
    Public CaptionUpdate As String

    Public EditGrooveFeatureName1 As String
    Public EditGroovePatternName1 As String
    Public EditGrooveFeatureName2 As String
    Public EditGroovePatternName2 As String
    Public EditGrooveFeatureName3 As String
    Public EditGroovePatternName3 As String

    Public AnotherEditFileName1 As String
    Public AnotherEditFileName2 As String
    Public EditPulleyNumber As Short

#Region "  ---------------------------------------------------------- Guide Part  "
    'All Guide form related variables
    Public Enum AddAsPerGuide
        ''' <summary>
        ''' Add has the value 0, which is the default for enum fields, so every flag declared below
        ''' is Add until it is set.
        ''' </summary>
        Add = 0
        ''' <summary>
        ''' DoNotAdd, with value 1, is the only other member; a flag reads DoNotAdd only after code
        ''' assigns it.
        ''' </summary>
        DoNotAdd = 1
    End Enum


    ''' <summary>
    ''' These flags keep one choice per design item for the guide form; three pitch diameter flags
    ''' and pair-named flags (1_2, 1_3, 2_3) cover up to three pulleys.
    ''' </summary>
    Public PitchDiameterFlag1 As AddAsPerGuide
    Public PitchDiameterFlag2 As AddAsPerGuide
    Public PitchDiameterFlag3 As AddAsPerGuide
    Public AdjustCenterDistanceFlag As AddAsPerGuide
    Public TransmissionRatioFlag_1_2 As AddAsPerGuide
    Public TransmissionRatioFlag_1_3 As AddAsPerGuide
    Public CenterDistanceFlag_1_2 As AddAsPerGuide
    Public CenterDistanceFlag_1_3 As AddAsPerGuide
    Public CenterDistanceFlag_2_3 As AddAsPerGuide
    Public PowerFlag As AddAsPerGuide
    Public TorqueFlag As AddAsPerGuide
    Public SpeedFlag As AddAsPerGuide
    Public BeltPitchLengthFlag As AddAsPerGuide

    Public GuideFormCaption As String
    Public GuideGroupDesignCriteria As String
    Public GuideOptionDesignCriteria_1 As String
    Public GuideOptionDesignCriteria_2 As String
    Public GuideGroupLoadCalculation As String
    Public GuideOptionLoadCalculation_1 As String
    Public GuideOptionLoadCalculation_2 As String
    Public GuideOptionLoadCalculation_3 As String
    Public GuideGroupDesignMethod As String
    Public GuideOptionDesignMethod_1 As String
    Public GuideOptionDesignMethod_2 As String
    Public GuideChkAssemblyRelation As String

    ''' <summary>
    ''' Corrected center distance result flags, one per pulley pair, with the same Add default.
    ''' </summary>
    Public CorrectedCenterDistanceResultFlag_1_2 As AddAsPerGuide
    Public CorrectedCenterDistanceResultFlag_1_3 As AddAsPerGuide
    Public CorrectedCenterDistanceResultFlag_2_3 As AddAsPerGuide
    Public StandardBeltPitchLengthResultFlag As AddAsPerGuide

#End Region '-Guide Part's Form Controls Region Ends

#Region "  Service Factor Form Var "
    Public ServiceFactFormCaption As String
    Public ServiceFactLabel As String
    Public ServiceFactDrivingMachine As String
    Public ServiceFactDrivenMachine As String

    Public ServiceFactorOption1 As String
    Public ServiceFactorOption2 As String
    Public ServiceFactorOption3 As String
    Public ServiceFactorOption4 As String

    '--------------------------------------------------------Service Factor variable ends 

#End Region

End Module
End Namespace
