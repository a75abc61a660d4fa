' Module-level shared state for the sync belt code. It holds the database connection used by the
' array-filling routines, helper objects for database, registry and regional settings, many text
' fields, and a set of AddAsPerGuide flags. Every member except the last three is public and
' global, so any routine in the project can read or overwrite it.
Imports SEERCommon

Namespace SyncBelt
Module modIOVariables
    ''' <summary>
    ''' Not assigned here. The modFillArrays routines use it as their command's connection, so it
    ''' must be set before they are called.
    ''' </summary>
    Public Dbconnection As System.Data.SQLite.SQLiteConnection   ''''Added DT-3104 20-02-2010
    ''' <summary>
    ''' Created at module initialization with the same key string that SEERSyncBelt passes to its
    ''' unit-of-measure object.
    ''' </summary>
    Public dbObj As SEERDataBaseClass = New SEERDataBaseClass("DTSEERV19")
    Public regObj As SEERRegistryClass = New SEERRegistryClass("DTSEERV19")
    Public regionalObj As SEERReginalSetttingsClass = New SEERReginalSetttingsClass("DTSEERV19")

#Region "Common Work Done"

    ''' <summary>
    ''' Declared without initial values, so each string field stays Nothing until some code assigns
    ''' it.
    ''' </summary>
    Public AssemblyBeginErr As String
    Public PartFileErr1 As String
    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errGeneric As String

    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String
    Public Font_Name As String
    Public Font_Size As Single
    Public EditFlag As Boolean
    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    Public ButtonClose As String
    Public CaptionUpdate As String

#End Region

#Region "SolveGuideDialog Work Done"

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


#End Region

#Region "ServiceFactorDialog"

    Public ServiceFactFormCaption As String
    Public ServiceFactLabel As String
    Public ServiceFactDrivingMachine As String
    Public ServiceFactDrivenMachine As String
    Public ServiceFactorOption1 As String
    Public ServiceFactorOption2 As String
    Public ServiceFactorOption3 As String
    Public ServiceFactorOption4 As String

#End Region


#Region "Edit GrooveFeature GroovePattern SimplyCutout Replace Dialog box control data... "


    Public AnotherEditFileName1 As String
    Public AnotherEditFileName2 As String
    ''' <summary>
    ''' Short with no range check. It starts at 0, while CurrentPulleyNumber below starts at 1.
    ''' </summary>
    Public EditPulleyNumber As Short
    Public EditGrooveFeatureName1 As String
    Public EditGroovePatternName1 As String
    Public EditSimplyCutoutName1 As String
    Public EditSimplyExtProtName1 As String
    Public EditGrooveFeatureName2 As String
    Public EditGroovePatternName2 As String
    Public EditSimplyCutoutName2 As String
    Public EditSimplyExtProtName2 As String
    Public EditGrooveFeatureName3 As String
    Public EditGroovePatternName3 As String
    Public EditSimplyCutoutName3 As String
    Public EditSimplyExtProtName3 As String

#End Region

#Region "Variables To Insert Dynamic formula while writing para file"

    ''' Varable ooperation flags with Add/Do not add operation 0/1
    Public Enum AddAsPerGuide
        Add = 0
        DoNotAdd = 1
    End Enum


    ''' <summary>
    ''' An enum field starts at its zero value, so every flag below is Add until it is set to
    ''' DoNotAdd.
    ''' </summary>
    Public AdjustCenterDistanceFlag As AddAsPerGuide
    Public NoOfTeethOnPulleyFlag_1 As AddAsPerGuide
    Public NoOfTeethOnPulleyFlag_2 As AddAsPerGuide
    Public NoOfTeethOnPulleyFlag_3 As AddAsPerGuide
    Public CenterDistanceFlag_1_2 As AddAsPerGuide
    Public CenterDistanceFlag_1_3 As AddAsPerGuide
    Public CenterDistanceFlag_2_3 As AddAsPerGuide
    Public TransmissionRatioFlag_1_2 As AddAsPerGuide
    Public TransmissionRatioFlag_1_3 As AddAsPerGuide
    Public PowerFlag As AddAsPerGuide
    Public TorqueFlag As AddAsPerGuide
    Public SpeedFlag As AddAsPerGuide
    Public BeltPitchLengthFlag As AddAsPerGuide
    Public BeltDesignationFlag As AddAsPerGuide

    Public CalculatedBeltPitchLengthResultFlag As AddAsPerGuide
    Public PitchCircleDiameterResultFlag As AddAsPerGuide
    Public StandardBeltPitchLengthResultFlag As AddAsPerGuide
    Public CorrectedCenterDistanceResultFlag_1_2 As AddAsPerGuide
    Public CorrectedCenterDistanceResultFlag_1_3 As AddAsPerGuide
    Public CorrectedCenterDistanceResultFlag_2_3 As AddAsPerGuide
    Public NoOfTeethOnBeltResultFlag As AddAsPerGuide
    Public StandardBeltLengthDesignationResultFlag As AddAsPerGuide

    ''' <summary>
    ''' Starts at 1, whereas SEERSyncBelt's pulley indexer is zero-based (0 to 2).
    ''' </summary>
    Public CurrentPulleyNumber As Short = 1

#End Region

    Public Const SEER_Help_CHM As String = "SEER_Help.chm"

    Public StdChoosen As Short

    Public Const SEER_Password As String = "YOUR_PASSWORD_HERE"

    ''' <summary>
    ''' Private to this module and separate from the local variables of the same names inside the
    ''' modFillArrays routines.
    ''' </summary>
    Private DataAdapter1 As New System.Data.SQLite.SQLiteDataAdapter
    Private DataSet1 As New DataSet
    Private SqlCommand As New System.Data.SQLite.SQLiteCommand
End Module
End Namespace
