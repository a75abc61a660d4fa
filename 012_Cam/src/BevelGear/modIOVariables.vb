' Holds the process-wide state shared by the bevel gear code: caption and message strings, failure
' and material lists, option flags, database connection objects, material table and column names,
' and computed cone geometry values. Every member is a public module member, so any routine in the
' namespace reads and writes it directly without passing parameters. The two database helper
' objects and the SQLite connection are created when the module is first touched. Every other
' member starts at its type default (Nothing, zero or the zero enum member) until code assigns it,
' so readers depend on writers having run first.
Option Strict On
Option Explicit On

Imports System.Data.SQLite
Imports SEERCommon
Namespace BevelGear
Module modIOVariables

    ' =======================================================================
    ' Description: All IO declarations are placed here
    ' =======================================================================
    ' =======================================================================
    ' Standard Variables
    ' =======================================================================
    Public Enum AddRowAsPerGuide
        ''' <summary>
        ''' AddRow is the zero member, so any field of this enum that is never assigned reads as
        ''' AddRow; swapping the numbers would flip that default for every flag below.
        ''' </summary>
        AddRow = 0
        DoNotAddRow = 1
    End Enum

    ''' <summary>
    ''' VB array bounds are upper indices, so this holds 11 strings, indices 0 through 10, each
    ''' Nothing until filled.
    ''' </summary>
    Public ArrayFailReasons(10) As String
    Public stdChoosen As Short

    Public Const SEER_Help_CHM As String = "SEER_Help.chm"

    Public Font_Name As String

    Public Font_Size As Single

    ''' <summary>
    ''' The same constant is handed to both database helper constructors below, so the two objects
    ''' are built with one shared value.
    ''' </summary>
    Public Const SEER_Password As String = "<DATABASE_PASSWORD>"
    ''' <summary>
    ''' Upper bound 46 gives 47 slots, indices 0 to 46.
    ''' </summary>
    Public ArrayMaterial(46) As String
    Public ButtonClose As String

    ''' <summary>
    ''' Created without a connection string, so it must be given one and opened before any command
    ''' can run on it.
    ''' </summary>
    Public rado As New SQLiteConnection

    ''' <summary>
    ''' Both objects are built during module initialization, so a constructor that throws here
    ''' surfaces as a type initialization failure on the first access to any member of this module,
    ''' not only these two.
    ''' </summary>
    Public dbObj As New SEERDataBaseClass(SEER_Password)
    Public regionalObj As New SEERReginalSetttingsClass(SEER_Password)
    ''' <summary>
    ''' Seven entries, indices 0 to 6.
    ''' </summary>
    Public DurabilityListArray(6) As String
    Public DisplayFailureFormCaption As String, DisplayFailureFormListBoxHeading As String, FailureReasonNumbers As String
    ''' <summary>
    ''' Equal to Math.PI, and lets code in the namespace write PI unqualified.
    ''' </summary>
    Public Const PI As Double = Math.PI
    Public EditFlag As Boolean
    Public AnotherEditFileName As String
    Public SaveFirstFileName As String, SaveSecondFileName As String, CaptionUpdate As String
    Public CurrentGearNumber As Short
    Public EditToothFeatureNameP As String
    Public EditToothPatternNameP As String
    Public EditToothFeatureNameG As String
    Public EditToothPatternNameG As String
    Public EditSimplyProtFeatureNameP As String
    Public EditSimplyCutFeatureNameP As String
    Public EditSimplyProtFeatureNameG As String
    Public EditSimplyCutFeatureNameG As String
    Public AssemblyBeginErr As String, GearErr1 As String, GearErr2 As String

    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errModelCreation As String
    Public errCheckInput As String

    ''' <summary>
    ''' Stored as Short rather than Boolean, so they start at 0 and can hold more than two states;
    ''' nothing in this module resets them between uses.
    ''' </summary>
    Public GuideOkClickedFlag As Short
    Public ApplicationOkClickedFlag As Short
    Public MaterialOkClickedFlag As Short

    ' =======================================================================
    ' Populating list with ROW entries
    ' =======================================================================
    Public GearAccuracyFlag As AddRowAsPerGuide
    ''' <summary>
    ''' Like GearAccuracyFlag above, each of these starts as AddRow (0) because enum fields default
    ''' to their zero value.
    ''' </summary>
    Public ApplicationFactorFlag As AddRowAsPerGuide
    Public DurabilityFlag As AddRowAsPerGuide
    Public ModuleFlag As AddRowAsPerGuide
    Public PowerFlag As AddRowAsPerGuide
    Public SpeedFlag As AddRowAsPerGuide
    Public TorqueFlag As AddRowAsPerGuide
    Public TotalUnitCorrectionFlag As AddRowAsPerGuide
    Public UnitCorrectionFlag As AddRowAsPerGuide
    '========================================================================================
    'Reading material Data
    '========================================================================================
    Public Const tableName1 As String = "BgSg_Material_ISO"
    ''' <summary>
    ''' Column names for the table in tableName1. The digit after fieldName ties each column to its
    ''' table, as with the _1 and _2 pair under tableName2 below.
    ''' </summary>
    Public Const fieldName1_1 As String = "sHlim"
    Public Const fieldName1_2 As String = "sFlim"

    Public Const tableName2 As String = "BgSg_Material_BM"
    Public Const fieldName2_1 As String = "SigmaAB"
    Public Const fieldName2_2 As String = "SigmaAC"
    '========================================================================================
    'Reading material Data
    '========================================================================================
    Public mat1ID As Short, mat2ID As Short
    ''' <summary>
    ''' Material IDs are Short and start at 0. Both elasticity values start at 0.0 until material
    ''' data is read, and Double division by them before then yields infinity or NaN rather than
    ''' raising an error.
    ''' </summary>
    Public modOfElasticityP As Double, modOfElasticityG As Double
    Public StressUnit As String
    '***************************************************************************
    'Advance Data form
    '***************************************************************************
    Public btnHelpCaption As String, btnOkCaption As String
    Public AdvancedFormCaption As String, AdvancedFrame1Caption As String, AdvancedFrame2Caption As String, AdvancedFrame3Caption As String
    Public AdvancedPinion As String, AdvancedGear As String
    Public AdvancedDynaFactor As String, AdvancedFaceLoadFactor As String, AdvancedTransverseLoadFactor As String
    Public AdvancedMidZoneFactor As String, AdvancedLoadSharingFactor As String, AdvancedElasticityFactorC As String
    Public AdvancedZoneFactorC As String, AdvancedBevelGearFactorC As String
    Public AdvancedRoughnessFactorC As String, AdvancedLubricantFactorC As String
    Public AdvancedVelocityFactorC As String, AdvancedSpiralAngleFactorC As String, AdvancedWorkHardenFactorC As String, AdvancedLifeFactorC As String
    Public AdvancedFormFactorB As String, AdvancedStressCorrectFactorB As String, AdvancedSpiralAngleFactorB As String, AdvancedContactRatioFactorB As String, AdvancedLifeFactorB As String, AdvancedNotchFactorB As String, AdvancedSizeFactorB As String
    Public AdvancedGeometryFactor As String, AdvancedBtnGearParam As String
    '***************************************************************************
    'Application Factor Group box
    '***************************************************************************
    Public AppFactorFormCaption As String, AppFactorLabel As String, AppFactorLabelDrivingMachine As String, AppFactorLabelDrivenMachine As String
    Public AppFactorOption1 As String, AppFactorOption2 As String, AppFactorOption3 As String, AppFactorOption4 As String
    '***************************************************************************
    'Durability Group Box
    '***************************************************************************
    Public DurabilityFormCaption As String, DurabilityLabel As String
    '***************************************************************************
    'Gear Parameter
    '***************************************************************************
    Public GearParamFormCaption As String, GearParamFrame1Caption As String, GearParamFrame1Label1 As String, GearParamFrame1Label2 As String, GearParamFrame1Label3 As String, GearParamFrame2Caption As String, GearParamPinion As String, GearParamGear As String, GearParamFrame2Label1 As String, GearParamFrame2Label2 As String, GearParamFrame2Label3 As String
    '***************************************************************************
    'Material Group box
    '***************************************************************************
    Public MaterialFormCaption As String, MaterialLabel As String, MaterialContactStress As String, MaterialBendingStress As String
    '***************************************************************************
    'Guide Group Box
    '***************************************************************************
    Public GuideFormCaption As String, GuideFrameStrengthCalculation As String
    Public GuideOptionStrengthCalculation_1 As String, GuideOptionStrengthCalculation_2 As String, GuideFrameStrengthCalculation2 As String
    Public GuideOptionStrengthCalculation2_1 As String, GuideOptionStrengthCalculation2_2 As String, GuideOptionStrengthCalculation2_3 As String, GuideFrameDistributionCorrection As String

    Public GuideOptionDistributionCorrection_1 As String, GuideOptionDistributionCorrection_2 As String, GuideFrameLaodCalculation As String
    Public GuideOptionLaodCalculation_1 As String, GuideOptionLaodCalculation_2 As String, GuideOptionLaodCalculation_3 As String


    ''' <summary>
    ''' Each geometric quantity appears twice, once with a P suffix and once with G. The lines group
    ''' diameters, then angles and heights, then cone radius and face angle. All are plain Doubles
    ''' that read 0 until computed, and their type enforces no unit.
    ''' </summary>
    Public VirtualOutsideDiaP As Double, VirtualBaseDiaP As Double, VirtualPitchDiaP As Double, VirtualRootDiaP As Double, VirtualOutsideDiaG As Double, VirtualBaseDiaG As Double, VirtualPitchDiaG As Double, VirtualRootDiaG As Double
    Public PitchAngleP As Double, PitchAngleG As Double, AddendumAngleP As Double, AddendumAngleG As Double, DedendumAngleP As Double, DedendumAngleG As Double, ToothHeightP As Double, ToothHeightG As Double
    Public PitchConeRadiusP As Double, PitchConeRadiusG As Double, FaceAngleP As Double, FaceAngleG As Double

End Module

End Namespace
