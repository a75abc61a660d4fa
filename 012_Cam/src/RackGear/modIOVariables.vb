' Holds the program-wide state that the rest of this rack-and-pinion code shares. Because members
' of a VB Module are implicitly Shared and reachable by their bare names, any code in the
' namespace can read or overwrite them directly. The shared state falls into a few groups: a
' database connection and three helper objects, caption and message strings, edit-time feature
' names, material selection, and a set of per-row RowDecesion flags. Nothing here sets an order of
' calls, so a field read before anything assigns it yields its type's default: 0, False, Nothing,
' or RowDecesion.Add.
Option Strict Off
Option Explicit On
Imports System.Data.SQLite
Namespace RackGear
Module modIOVariables

    Public Const SEER_Help_CHM As String = "SEER_Help.chm"

    ''' <summary>
    ''' Stays Nothing until some other code assigns and opens a connection, so callers must not use
    ''' it before that happens.
    ''' </summary>
    Public Dbconnection As SQLiteConnection
    ''' <summary>
    ''' The three SEERCommon helpers are created as the module initializes, and each one gets the
    ''' same key string, so they all work against the same setting.
    ''' </summary>
    Public regObj As New SEERCommon.SEERRegistryClass("DTSEERV19")
    Public dbObj As New SEERCommon.SEERDataBaseClass("DTSEERV19")
    Public regionalObj As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")


    Public Const SEER_Password As String = "YOUR_DB_PASSWORD"


    ''' <summary>
    ''' A Double keeps only about 15 to 17 significant digits, so this literal is rounded to the
    ''' nearest representable double.
    ''' </summary>
    Public Const PI As Double = 3.1415926535897932

    Public StdChoosen As Short

    ''' <summary>
    ''' Starts as False until some code sets it.
    ''' </summary>
    Public EditFlag As Boolean

    ''' <summary>
    ''' Numeric fields like this one and the gear numbers below start at 0, so a count or index of 0
    ''' cannot be told apart from never having been set.
    ''' </summary>
    Public EffectiveNoOfTeethRack_Model As Integer

    Public CurrentGearNumber As Integer
    Public AnotherEditGearNumber As Integer

    ''' <summary>
    ''' These edit-time names start as Nothing. With Option Strict Off, a VB comparison such as x =
    ''' "" is True for Nothing, but calling a member on the string, such as Length, throws.
    ''' </summary>
    Public AnotherEditFileName As String
    Public EditToothFeatureNamePinion As String
    Public EditToothPatternNamePinion As String
    Public EditToothFeatureNameRack As String
    Public EditToothPatternNameRack As String
    Public EditToothCutNameRack As String
    Public EditSectorCutOffRack As String
    Public EditBossForRack As String
    Public EditHoleCutAgainRack As String

    Public EditSimplyProtFeatureNamePinion As String
    Public EditSimplyCutFeatureNamePinion As String
    Public EditSimplyProtFeatureNameRack As String
    Public EditSimplyCutFeatureNameRack As String

    ''' <summary>
    ''' The caption and message strings below have no values in this file, so a form that shows one
    ''' before it is loaded will show an empty text.
    ''' </summary>
    Public AdvancedFormCaption As String
    Public AdvancedFrame1Caption As String
    Public AdvancedFrame2Caption As String
    Public AdvancedFrame3Caption As String
    Public AdvancedPinion As String
    Public AdvancedRack As String
    Public AdvancedDynaFactor As String
    Public AdvancedFaceLoadFact As String
    Public AdvancedTransverseLoadFact As String
    Public AdvancedElasticityFact As String
    Public AdvancedZoneFact As String
    Public AdvancedZoneFact2 As String
    Public AdvancedContactRatioFactC As String
    Public AdvancedLubricantFact As String
    Public AdvancedVelocityFact As String
    Public AdvancedHelixAngleFactC As String
    Public AdvancedWorkHardenFact As String
    Public AdvancedLifeFactC As String
    Public AdvancedFormFact As String
    Public AdvancedStressCorrectFact As String
    Public AdvancedHelixAngleFactB As String
    Public AdvancedContactRatioFactB As String
    Public AdvancedLifeFactB As String
    Public AdvancedNotchFact As String

    Public AdvancedBtnGearParam As String


    Public GearParamFormCaption As String
    Public GearParamFrame1Caption As String
    Public GearParamFrame1Label1 As String
    Public GearParamFrame1Label2 As String
    Public GearParamFrame1Label3 As String
    Public GearParamFrame2Caption As String
    Public GearParamPinion As String
    Public GearParamRack As String
    Public GearParamFrame2Label1 As String
    Public GearParamFrame2Label2 As String
    Public GearParamFrame2Label3 As String


    Public AssemblyBeginErr As String
    Public PartFileErr1 As String

    Public errModelCreation As String
    Public errDatabase As String
    Public errParFile As String
    Public errGeneric As String

    Public Font_Name As String
    ''' <summary>
    ''' Defaults to 0 until it is assigned, so it should be set before it is applied to any control
    ''' font.
    ''' </summary>
    Public Font_Size As Single

    Public ButtonOK As String
    Public ButtonHelp As String
    Public ButtonCancel As String
    Public ButtonClose As String
    Public CaptionUpdate As String

    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String

    Public GuideFormCaption As String
    Public GuideGroupTypeOfRack As String
    Public GuideRadioTypeOfRack_1 As String
    Public GuideRadioTypeOfRack_2 As String
    Public GuideRadioTypeOfRack_3 As String
    Public GuideGroupRackSpanCalculation As String
    Public GuideRadioRackSpanCalculation_1 As String
    Public GuideRadioRackSpanCalculation_2 As String
    Public GuideRadioRackSpanCalculation_3 As String
    Public GuideGroupUnitCorrection As String
    Public GuideRadioUnitCorrection_1 As String
    Public GuideRadioUnitCorrection_2 As String
    Public GuideGroupFaceWidth As String
    Public GuideRadioFaceWidth_1 As String
    Public GuideRadioFaceWidth_2 As String
    Public GuideOutputGeometricalParameters As String
    Public GuideOutputGeometricalParameters_1 As String
    Public GuideOutputGeometricalParameters_2 As String
    Public GuideChkAssemblyRelation As String

    Public ApplicationFactFormCaption As String
    Public ApplicationFactLabel As String
    Public ApplicationFactDrivingMachine As String
    Public ApplicationFactDrivenMachine As String
    Public ApplicationFactorOption1 As String
    Public ApplicationFactorOption2 As String
    Public ApplicationFactorOption3 As String
    Public ApplicationFactorOption4 As String

    Public MaterialFormCaption As String
    Public MaterialLabel As String
    Public MaterialFrame1 As String
    Public MaterialFrame2 As String
    Public MaterialContactStress As String
    Public MaterialBendingStress As String

    ''' <summary>
    ''' The table name and its two column names are fixed at compile time, so a renamed table or
    ''' column in the database has to be matched here.
    ''' </summary>
    Public Const tableName1 As String = "RackGear_BgSg_Material_ISO"
    Public Const fieldName1_1 As String = "sHlim"
    Public Const fieldName1_2 As String = "sFlim"


    ''' <summary>
    ''' In VB the bound 46 is the upper index, so the array holds 47 slots, numbered 0 through 46,
    ''' and each slot starts as Nothing.
    ''' </summary>
    Public ArrayMaterial(46) As String
    ''' <summary>
    ''' A Short holds values from -32768 to 32767, and an unassigned ID reads as 0.
    ''' </summary>
    Public mat1ID As Short
    Public mat2ID As Short

    Public modOfElasticityP As Double
    Public modOfElasticityG As Double

    ''' <summary>
    ''' The members take the values 0, 1 and 2 in order, and because Add is 0, any flag of this type
    ''' that was never assigned already equals Add.
    ''' </summary>
    Public Enum RowDecesion

        Add = 0
        AddButDisable = 1
        DoNotAdd = 2

    End Enum

    ''' <summary>The desired gear ratio and centre distance rows are shown while the value is not defined by the guide (RowDecesion.Add).</summary>
    Public Enum DesiredGearRatio
        ''' <summary>
        ''' Both NotDefine members take the value of RowDecesion.Add, which is 0. With Option Strict
        ''' Off, a flag such as DesiredGearRatioFlag_Inp can then be compared with
        ''' DesiredGearRatio.NotDefine and match when the flag is Add.
        ''' </summary>
        NotDefine = RowDecesion.Add
    End Enum
    Public Enum DesiredCenterDist
        NotDefine = RowDecesion.Add
    End Enum

    ''' <summary>
    ''' Each flag starts as Add (0), and every flag is independent, so setting one leaves all the
    ''' others unchanged.
    ''' </summary>
    Public DesiredGearRatioFlag_Inp As RowDecesion
    Public DesiredCenterDistFlag_Inp As RowDecesion
    Public MountingHoleDiaRackFlag_Inp As RowDecesion
    Public AngularTravelRackFlag_Inp As RowDecesion
    Public AngularTravelPinionFlag_Inp As RowDecesion

    Public CycleTimeRackFlag_Inp As RowDecesion
    Public LinearSpeedRackFlag_Inp As RowDecesion
    Public TotalUnitCorrectionFlag_Inp As RowDecesion
    Public UnitCorrectionRackFlag_Inp As RowDecesion
    Public UnitCorrectionPinionFlag_Inp As RowDecesion

    Public LinearRackTravelFlag_InP As RowDecesion
    Public NumberOfTeethPinionFlag_Inp As RowDecesion
    Public NumberOfTeethRackFlag_Inp As RowDecesion
    Public FaceWidthRackFlag_Inp As RowDecesion
    Public FaceWidthPinionFlag_Inp As RowDecesion

    ''' <summary>
    ''' Like the group above, every flag here stays at Add until some code assigns AddButDisable or
    ''' DoNotAdd.
    ''' </summary>
    Public ProductCenterDistanceFlag_Res As RowDecesion
    Public SpeedRackFlag_Res As RowDecesion
    Public TorqueRackFlag_Res As RowDecesion
    Public AngularRackTravelFlag_Res As RowDecesion
    Public BaseDiaRackFlag_Res As RowDecesion
    Public TipDiaRackFlag_Res As RowDecesion
    Public PitchDiaRackFlag_Res As RowDecesion
    Public RootDiaRackFlag_Res As RowDecesion
    Public SectorAngleRackFlag_Res As RowDecesion
    Public RectangularRackLengthFlag_Res As RowDecesion
    Public LinearRackTravelFlag_Res As RowDecesion
    Public NumberOfTeethRackFlag_Res As RowDecesion
    Public NumberOfTeethPinionFlag_Res As RowDecesion
    Public WorkingPitchDiaRackFlag_Res As RowDecesion
    Public UnitCorrectionRackFlag_Res As RowDecesion
    Public UnitCorrectionPinionFlag_Res As RowDecesion
    Public FaceWidthRackFlag_res As RowDecesion
    Public FaceWidthPinionFlag_res As RowDecesion

    Public AddendumRackFlag_res As RowDecesion
    Public DedendumRackFlag_res As RowDecesion
    Public ToothHeightRackFlag_res As RowDecesion


    Public ActualGearRatioFlag_res As RowDecesion

    ''' <summary>
    ''' Both unit strings start as Nothing until assigned.
    ''' </summary>
    Public UnitMPa As String


    Public StressUnit As String


End Module
End Namespace
