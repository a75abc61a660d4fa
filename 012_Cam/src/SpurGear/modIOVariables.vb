' Holds the spur gear program's shared state as public module-level fields, so every form and
' routine in the namespace reads and writes the same values without passing them around. When the
' module is first used it creates the regional-settings, database and registry helper objects,
' each given the same password constant, plus a SQLite connection that is not yet opened. Most
' string fields are form captions, labels and messages; they stay Nothing, and so show as empty,
' until other code assigns them. The AddRowAsPerGuide flags record choices made in the wizard, and
' the enums map local names onto values from the shared SEER library.
Option Explicit On

Imports System.Data.SQLite
Imports SEERCommon

Namespace SpurGear
Module modIOVariables

    'Class instances
    Public regionalObj As New SEERReginalSetttingsClass(SEER_Password)
    ''' <summary>
    ''' Uses the same SEER_Password constant as the line above. The module-qualified form and the
    ''' bare name mean the same thing here, and a constant can be used before the line that declares
    ''' it.
    ''' </summary>
    Public dbObj As New SEERDataBaseClass(modIOVariables.SEER_Password)
    Public regObj As New SEERRegistryClass(modIOVariables.SEER_Password)
    ''' <summary>
    ''' Created without a connection string, so ConnectionString must be set and Open called before
    ''' any command runs on it.
    ''' </summary>
    Public rado As New SQLiteConnection
    Public Const SEER_Help_CHM As String = "SEER_Help.chm"


    ''' <summary>
    ''' Font_Name is Nothing and Font_Size is 0 until assigned, so code that builds a font from them
    ''' needs them set first.
    ''' </summary>
    Public Font_Name As String
    Public Font_Size As Single


    ''' <summary>
    ''' Members take implicit values: AddRow is 0 and DoNotAddRow is 1.
    ''' </summary>
    Public Enum AddRowAsPerGuide As Integer
        AddRow
        DoNotAddRow
        ''' <summary>
        ''' Calculate is an alias with the same value, 0, as AddRow, so a test such as flag =
        ''' Calculate is true exactly when flag = AddRow.
        ''' </summary>
        Calculate = AddRow
    End Enum

    ''' <summary>The kind of the pair (the guide's GearType): a spur (external) pair or an internal gear.</summary>
    Public Enum enumGearType
        ''' <summary>
        ''' Each value is copied from SEERSpurGuide.SpurGearType, so converting between the two
        ''' enums keeps the same number in both directions.
        ''' </summary>
        Spur = SEERSpurGuide.SpurGearType.ExternalGear
        Internal = SEERSpurGuide.SpurGearType.InternalGear
    End Enum

    ''' <summary>Subsection kinds of the spur gear report, as SEERReportClass.SubSection values.</summary>
    Public Enum DefineSubSection
        ''' <summary>
        ''' The only member is an alias of FailureReasons, so a conversion is enough to pass it
        ''' where SEERReportClass expects a SubSection.
        ''' </summary>
        ERROR_WARNING = SEERCommon.SEERReportClass.SubSection.FailureReasons
    End Enum
    ''' <summary>
    ''' All three helper constructors at the top of the module receive this constant, so changing it
    ''' changes what every one of them is given.
    ''' </summary>
    Public Const SEER_Password = "YOUR_PASSWORD"
    ''' <summary>
    ''' VB array bounds are upper indices, so this array has 14 slots, indices 0 to 13, and
    ''' ArrayMaterial has 47, indices 0 to 46. Every slot is Nothing until filled.
    ''' </summary>
    Public ArrayFailReasons(13) As String
    Public ArrayMaterial(46) As String
    Public ButtonClose As String
    Public DisplayFailureFormCaption As String
    Public DisplayFailureFormListBoxHeading As String
    Public FailureReasonNumbers As String
    Public stdChoosen As Short

    ''' <summary>
    ''' This literal rounds to the same Double as Math.PI.
    ''' </summary>
    Public Const PI As Double = 3.141592653589793
    Public EditFlag As Boolean
    Public AnotherEditFileName As String
    Public CaptionUpdate As String
    ''' <summary>
    ''' Seven slots, indices 0 to 6.
    ''' </summary>
    Public DurabilityListArray(6) As String
    Public CurrentGearNumber As Short

    '## Variables related to Checking Inputs
    Public PMCSliderValue As Short = 4  '## Default value set to 4 as per Shigley's Mech. Eng. Design Book
    ''' <summary>
    ''' The P and G suffixes pair each field with a twin. These Short flags start at 0, and the edit
    ''' name strings start as Nothing.
    ''' </summary>
    Public colorFlagP As Short
    Public colorFlagG As Short
    Public EditToothFeatureNameP As String
    Public EditToothPatternNameP As String
    Public EditToothFeatureNameG As String
    Public EditToothPatternNameG As String
    Public EditToothCutNameG As String
    Public EditSimplyProtFeatureNameP As String
    Public EditSimplyCutFeatureNameP As String
    Public EditSimplyProtFeatureNameG As String
    Public EditSimplyCutFeatureNameG As String

    '## Variables Related to WizardBox
    Public HelixAngleFlag As AddRowAsPerGuide
    Public HelixAngleDirectionFlag As AddRowAsPerGuide
    Public TotalUnitCorrectionFlag As AddRowAsPerGuide
    Public UnitCorrectionFlag As AddRowAsPerGuide
    Public FaceWidthFlag As AddRowAsPerGuide
    Public NumOfTeethFlag As AddRowAsPerGuide
    Public NumOfModuleFlag As AddRowAsPerGuide
    Public CenterDistanceFlag As AddRowAsPerGuide
    Public PowerFlag As AddRowAsPerGuide
    Public SpeedFlag As AddRowAsPerGuide
    Public TorqueFlag As AddRowAsPerGuide
    Public ContactStressFlag As AddRowAsPerGuide
    Public GearAccuracyFlag As AddRowAsPerGuide
    Public ApplicationFactorFlag As AddRowAsPerGuide
    Public PinionMountConstantFlag As AddRowAsPerGuide
    Public DurabilityFlag As AddRowAsPerGuide
    ''' <summary>
    ''' Same type and default as the flags above, even though the name has no Flag suffix.
    ''' </summary>
    Public ToothRootFactor As AddRowAsPerGuide
    ''' <summary>
    ''' These OkClicked fields are Short, not Boolean, and start at 0. LoadedFirstTime starts False.
    ''' </summary>
    Public GuideOkClickedFlag As Short
    Public ApplicationOkClickedFlag As Short
    Public KFactorOkClickedFlag As Short
    Public MaterialOkClickedFlag As Short
    Public LoadedFirstTime As Boolean

    '## Variable Related to Advanced Calculation
    Public AdvancedCalculationsFlag As AddRowAsPerGuide
    '## Variables Related to Material
    Public Const tableName1 As String = "BgSg_Material_ISO"
    ''' <summary>
    ''' Each field constant goes with the table constant of the same number: fieldName1_1 and
    ''' fieldName1_2 belong to tableName1, and fieldName2_1 and fieldName2_2 belong to tableName2. A
    ''' renamed column or table has to be changed here.
    ''' </summary>
    Public Const fieldName1_1 As String = "sHlim"
    Public Const fieldName1_2 As String = "sFlim"
    Public Const tableName2 As String = "BgSg_Material_BM"
    Public Const fieldName2_1 As String = "SigmaAB"
    Public Const fieldName2_2 As String = "SigmaAC"
    ''' <summary>
    ''' Short material IDs start at 0 and must fit from -32768 to 32767.
    ''' </summary>
    Public mat1ID As Short
    Public mat2ID As Short
    ''' <summary>
    ''' These Double values start at 0.0. Dividing by them before they are assigned gives Infinity
    ''' or NaN, not an exception.
    ''' </summary>
    Public modOfElasticityP As Double
    Public modOfElasticityG As Double
    ''' <summary>
    ''' StressUnit starts as Nothing, so any text that joins it with a value shows no unit until it
    ''' is assigned.
    ''' </summary>
    Public StressUnit As String

    '## Variables Related to .dat File
    Public AssemblyBeginErr As String
    ''' <summary>
    ''' Message strings for database, file, path, model and input errors. Like the captions, they
    ''' hold text only after other code fills them.
    ''' </summary>
    Public GearErr1 As String
    Public GearErr2 As String
    Public errDatabase As String
    Public errParFile As String
    Public errUserPath As String
    Public errModelCreation As String
    Public errCheckInput As String

    ' Variables related to frmGuide - Start
    Public GuideformCaption As String
    ''' <summary>
    ''' The numeric suffix on each Guide option follows the order of the options within its frame,
    ''' and each frame has two or three options.
    ''' </summary>
    Public GuideFrameTypeGear As String
    Public GuideOptionTypeGear_1 As String
    Public GuideOptionTypeGear_2 As String
    Public GuideFrameGeometryParam As String
    Public GuideOptionGeometryParam_1 As String
    Public GuideOptionGeometryParam_2 As String
    Public GuideOptionGeometryParam_3 As String
    Public GuideFrameStrengthCal As String
    Public GuideOptionStrengthCal_1 As String
    Public GuideOptionStrengthCal_2 As String
    Public GuideFrameReachCenterDistance As String
    Public GuideOptionReachCenterDistance_1 As String
    Public GuideOptionReachCenterDistance_2 As String
    Public GuideFrameLoadCal As String
    Public GuideOptionLoadCal_1 As String
    Public GuideOptionLoadCal_2 As String
    Public GuideOptionLoadCal_3 As String
    Public GuideFrameDistributionCorrection As String
    Public GuideOptionDistributionCorrection_1 As String
    Public GuideOptionDistributionCorrection_2 As String
    Public GuideOptionDistributionCorrection_3 As String
    Public GuideFrameStrengthCal2 As String
    Public GuideOptionStrengthCal2_1 As String
    Public GuideOptionStrengthCal2_2 As String
    Public GuideFrameFacewidthValues As String
    Public GuideOptionFacewidthValues_1 As String
    Public GuideOptionFacewidthValues_2 As String
    Public GuideBtnOk As String
    Public GuideBtnHelp As String
    ' Variables related to frmGuide - End
    Public chkAssemblyRelationCaption As String
    ''' <summary>
    ''' A single shared report string, so each writer sees what earlier writers left in it unless it
    ''' is reset.
    ''' </summary>
    Public strReport As String

    ' Variables related to frmAC- Start
    Public AdvancedFormCaption As String
    ''' <summary>
    ''' Caption and label texts for the advanced factors form. The names ending in C and B split the
    ''' factors into two groups of contact and bending entries.
    ''' </summary>
    Public AdvancedFrame1Caption As String
    Public AdvancedFrame2Caption As String
    Public AdvancedFrame3Caption As String
    Public AdvancedPinion As String
    Public AdvancedGear As String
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
    Public AdvancedBtnOk As String
    Public AdvancedBtnHelp As String
    ' Variables related to frmAC- End

    ' Variables related to frmAppF- Start
    Public AppFactorFormCaption As String
    ''' <summary>
    ''' The four AppFactorOption texts cover the choices on the application factor form. Driving and
    ''' driven machine labels head its two sides.
    ''' </summary>
    Public AppFactorLabel As String
    Public AppFactorLabelDrivingMachine As String
    Public AppFactorLabelDrivenMachine As String
    Public AppFactorOption1 As String
    Public AppFactorOption2 As String
    Public AppFactorOption3 As String
    Public AppFactorOption4 As String
    Public AppFactorBtnOk As String
    Public AppFactorBtnHelp As String
    ' Variables related to frmAppF- End

    ' Variables related to frmDurability-Start
    Public DurabilityFormCaption As String
    ''' <summary>
    ''' Durability form texts. The choices themselves are held in DurabilityListArray.
    ''' </summary>
    Public DurabilityLabel As String
    Public DurabilityBtnOk As String
    Public DurabilityBtnHelp As String
    ' Variables related to frmDurability-End

    ' Variables related to frmGearParam-Start
    Public GearParamFormCaption As String
    ''' <summary>
    ''' GearParam labels are numbered by frame and then by position within that frame.
    ''' </summary>
    Public GearParamFrame1Caption As String
    Public GearParamFrame1Label1 As String
    Public GearParamFrame1Label2 As String
    Public GearParamFrame1Label3 As String
    Public GearParamFrame2Caption As String
    Public GearParamPinion As String
    Public GearParamGear As String
    Public GearParamFrame2Label1 As String
    Public GearParamFrame2Label2 As String
    Public GearParamFrame2Label3 As String
    Public GearParamBtnOk As String
    Public GearParamBtnHelp As String
    ' Variables related to frmGearParam-End

    ' Variables related to frmMaterial-Start
    Public MaterialFormCaption As String
    ''' <summary>
    ''' Material form texts. The contact and bending stress captions go with the two stress columns
    ''' named in the material table constants.
    ''' </summary>
    Public MaterialLabel As String
    Public MaterialContactStress As String
    Public MaterialBendingStress As String
    Public MaterialBtnOk As String
    Public MaterialBtnHelp As String
    ' Variables related to frmMaterial-End

    ' Variables related to frmPMC- Start
    Public PMCFormCaption As String
    ''' <summary>
    ''' Captions for the PMC form that goes with PMCSliderValue.
    ''' </summary>
    Public PMCPinion As String
    Public PMCGear As String
    Public PMCPitchOfBearing As String
    Public PMCMoveFromShaftCenter As String
    Public PMCMediumShaftDia As String
    Public PMCBtnOk As String
    Public PMCBtnHelp As String
    ' Variables related to frmPMC-End

    ' Variables related to frmAdvancedCalc-Start
    Public lblAC_AdvancedCalculations As String
    ''' <summary>
    ''' Labels for the advanced calculation form, covering tooth counts, module, correction,
    ''' backlash, span and chordal dimensions, and tolerances.
    ''' </summary>
    Public lblAC_FinalizeOutputResults As String
    Public lblAC_AppendOutputParameters As String
    Public lblAC_NoOfTeethOnPinion As String
    Public lblAC_NoOfTeethOnGear As String
    Public lblAC_Module As String
    Public lblAC_CenterDistance As String
    Public lblAC_HelixAngle As String
    Public lblAC_PressureAngle As String
    Public lblAC_TeethTypes As String
    Public lblAC_NA As String
    Public lblAC_StubbedGear As String
    Public lblAC_LongGear As String
    Public lblAC_CorrectionMethods As String
    Public lblAC_X1asinput As String
    Public lblAC_ProportionatewithSizes As String
    Public lblAC_Percentage As String
    Public lblAC_TotalCorrection As String
    Public lblAC_X1 As String
    Public lblAC_X2 As String
    Public lblAC_BacklashCalculations As String
    Public lblAC_SpanMeasurement As String
    Public lblAC_ChordalDimensions As String
    Public lblAC_SpanNoOfTeeth As String
    Public lblAC_NormalCircularToothThickness As String
    Public lblAC_TeethNoOfEquivalentSpurGear As String
    Public lblAC_HalfOfToothAngleOnPitchCircle As String
    Public lblAC_ChordalThickness As String
    Public lblAC_ChordalAddendum As String
    Public lblAC_UpperTolerance As String
    Public lblAC_LowerTolerance As String
    Public lblAC_CenterDistanceTolerance As String
    Public lblAC_ToothThicknessForPinion As String
    Public lblAC_ToothThicknessForGear As String
    Public lblAC_Minimum As String
    Public lblAC_Maximum As String
    Public lblAC_Circular As String
    Public lblAC_Normal As String
    Public lblAC_Ref_Plane As String
    Public lblAC_Input As String
    Public lblAC_Output As String
    Public lblAC_Backlash As String
    Public lblAC_GearCavity As String
    Public lblAC_X1Eqlto0 As String
    Public lblAC_SetX1 As String
    ''' <summary>
    ''' Last label of the advanced calculation form.
    ''' </summary>
    Public lblAC_Apply As String
    ' Variables related to frmAdvancedCalc-End

End Module
End Namespace
