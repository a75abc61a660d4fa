' Sizes a rack-and-pinion pair and rates its strength. A straight rack, an external circular rack
' or an internal circular rack is worked from either a given pinion tooth count or a desired
' center distance, under ANSI (AGMA-style) or ISO/DIN/JIS-style factors. All inputs, intermediate
' factors and outputs live in module-level fields that the private routines read and write in a
' fixed order: a geometry routine sets teeth, pitch diameters and face widths;
' GetCalculatedParameters (through GetFinalCorrection) adds the operating angle, profile shifts,
' diameters, contact ratio and dynamics; GetStrengthValidation then runs the contact factors
' before the bending factors that reuse them. Tolerance data comes from SQLite tables through the
' connection opened at the start of each call. Failures collect as "##"-separated DesignFailure
' codes, and at the end GetOutputsAll copies the fields into the result (NaN and Infinity become
' 0) before ClearAllVariables resets everything for the next call.
Option Explicit On

Imports System
Imports System.Math
Imports System.Data.SQLite
Imports SEERCommon.SEERDataBaseClass
Imports SEERCommon.SEERReginalSetttingsClass

Module modRackGearCal
    Const PI As Double = 3.141592653589793

    ''' <summary>
    ''' Connection opened at the start of each Main_RackCalculations call from the chosen standard
    ''' and closed in its Finally block. Cal_DynamicFactor_KV, Cal_RunAllowance_YAlpha and
    ''' Cal_FaceLoadFactor_KHbeta run their table lookups through it, so the strength stage can only
    ''' work while it is open.
    ''' </summary>
    Dim rado As SQLiteConnection
    ''' <summary>
    ''' Recreated on every call. GetOutputsAll and the ANSI quality-number step pass values through
    ''' its FormatNumber with a pattern such as "0.0000" and then use the result as a number.
    ''' </summary>
    Dim regionalObj As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
    Dim dbObj As New SEERCommon.SEERDataBaseClass("DTSEERV19")
#Region "Matrial Properties"

    ''' <summary>
    ''' Material ID numbers chosen by the caller. The life factor, run-in allowance and
    ''' notch-sensitivity routines branch on them in groups: 0; 1–18, 21–26 and 30; 27–29 and 31–36;
    ''' 19–20; 41–46 (some routines put 0 with the first group). An ID in no group leaves the
    ''' matching factor at its earlier value.
    ''' </summary>
    Dim RackMaterial As Integer
    Dim PinionMaterial As Integer

#End Region

    ''' <summary>
    ''' Defaults only; Main_RackCalculations overwrites both from its arguments before any
    ''' calculation reads them.
    ''' </summary>
    Dim cStdchoosen As Standards = Standards.ISO '1-ANSI 2-ISO 3-DIN 4-JIS
    Dim cRackType As RackType = RackType.CircularRackExternal

    ''' <summary>
    ''' Center distance from the pitch diameters alone, before profile shift: half the sum for
    ''' external and straight racks, half the difference for internal ones. GetFinalCorrection
    ''' compares it with the desired distance to find the operating pressure angle.
    ''' </summary>
    Dim CenterDistanceCal As Double = 0
    ''' <summary>
    ''' Tooth count of the full circle that a circular rack belongs to; it can be fractional when it
    ''' comes from pinion teeth × ratio. For a straight rack it is set equal to the pinion count so
    ''' that every ratio-based formula sees a ratio of 1.
    ''' </summary>
    Dim EffectiveNoOfTeethRackCal As Double = 0
    ''' <summary>
    ''' Path of contact along the line of action, filled per rack type in GetCalculatedParameters;
    ''' divided by the base pitch it gives ContactRatioOut.
    ''' </summary>
    Dim LengthOfContact As Double = 0
    ''' <summary>
    ''' Involute values tan α − α (α in radians) of the operating and the reference pressure angle,
    ''' used by GetFinalCorrection to derive the total profile shift in Standard mode.
    ''' </summary>
    Dim InvOperatingPressureAngleCal As Double = 0
    Dim InvPressureAngleCal As Double = 0
    Dim CenterDistanceBeforePushingCal As Double = 0
    Dim AllowedTangentialForcePinionCal As Double = 0
    Dim LewisFormFactorCal As Double = 0

    Dim Var_1 As Double = 0
    Dim Var_2 As Double = 0

    Dim Alpha_wt As Double = 0                              'Operating pressure angle'
    ''' <summary>
    ''' Transverse contact ratio recomputed from the diameters by Cal_ConRatioFactor_Zsigma. C_Gama,
    ''' Z_sigma and Y_sigma all depend on it, so that routine has to run before them.
    ''' </summary>
    Dim SAlpha As Double = 0
    Dim SAlpha_n As Double = 0
    ''' <summary>
    ''' Helix angle in degrees. Cal_C_Gama sets it to 0 (ISO and JIS paths) and its readers take its
    ''' cosine or tangent, so the numbers used throughout are those of straight teeth.
    ''' </summary>
    Dim Beta As Double = 0
    Dim inv_Alpha_n As Double = 0
    Dim inv_Alpha_w As Double = 0
    ''' <summary>
    ''' Tangential force from the caller. Every stress formula uses this value rather than
    ''' TangentialForceOut, which GetCalculatedParameters derives from pinion torque and therefore
    ''' includes the efficiency.
    ''' </summary>
    Dim cTangentialForce As Double = 0

    'Pinion and Rack Allowable Stress Material Number
    Dim Sigma_Hlim1 As Double = 0            '1-ANSI 2-DIN3974 3-ISO6336(MQ) 4-ISO6336(ME) 5-ISO6336(MX)
    Dim Sigma_Hlim2 As Double = 0
    Dim Sigma_Flim1 As Double = 0
    Dim Sigma_Flim2 As Double = 0
    '###############################################################
    '###   Calculate Allowble Contact Stress And Bending Stress  ### 
    '###############################################################


#Region "Allowble Contact Stress And Bending Stress Variables"

    ''' <summary>
    ''' Suffix 1 marks the pinion and 2 the rack in all stress fields. HO is the nominal contact
    ''' stress, H the stress with load factors and HP the permissible stress in the ISO/DIN/JIS
    ''' branch; in the ANSI branch sigma_HP holds the computed contact stress instead.
    ''' </summary>
    Dim Sigma_HO1 As Double = 0             'When ZH ZE Z_sigma==1
    Dim Sigma_H1 As Double = 0
    Dim sigma_HP1 As Double = 0
    Dim Sigma_HO2 As Double = 0             'When ZH ZE Z_sigma==1
    Dim Sigma_H2 As Double = 0
    Dim sigma_HP2 As Double = 0

    ''' <summary>
    ''' Bending counterparts: FO nominal, F with load factors, FP permissible in the ISO/DIN/JIS
    ''' branch. The ANSI branch stores its computed bending stress in Sigma_FP, and GetOutputsAll
    ''' reports these fields as allowable stresses.
    ''' </summary>
    Dim Sigma_F1 As Double = 0
    Dim Sigma_F2 As Double = 0
    Dim Sigma_FO1 As Double = 0
    Dim Sigma_FO2 As Double = 0
    Dim Sigma_FP1 As Double = 0
    Dim Sigma_FP2 As Double = 0

#End Region

    '#################################################
    '###   Calculate Pinion And Rack Life Factor   ###
    '#################################################


#Region "Pinion And Rack Life Factor Variables"

    ''' <summary>
    ''' Load factors shared by the contact and bending checks: KA from the caller, KV from
    ''' Cal_DynamicFactor_KV, KH_beta and KH_alpha from the two face-load routines.
    ''' </summary>
    Dim KA As Double = 0
    Dim KV As Double = 0
    Dim KH_alpha As Double = 0
    Dim KH_beta As Double = 0
    Dim ZH As Double = 0
    Dim ZE As Double = 0
    Dim Z_sigma As Double = 0
    Dim Z_beta As Double = 0
    ''' <summary>
    ''' Life factors from Cal_LifeFactor_ZNT. The ANSI contact branch replaces both with 0.83 for
    ''' its own rating; For_BendingStress then recomputes them from the materials, and that later
    ''' value is the one reported.
    ''' </summary>
    Dim ZNT1 As Double = 0
    Dim ZNT2 As Double = 0
    Dim Zlub1 As Double = 0
    Dim Zlub2 As Double = 0
    Dim Czl1 As Double = 0
    Dim Czl2 As Double = 0
    ''' <summary>
    ''' Set to 30 by Cal_LubricantFactor_ZL just before the lubricant formula reads it.
    ''' </summary>
    Dim v50 As Double = 0                   '50µm 
    Dim zv1 As Double = 0
    Dim zv2 As Double = 0
    Dim Czv1 As Double = 0
    Dim Czv2 As Double = 0
    Dim ZW1 As Double = 0
    Dim ZW2 As Double = 0
    ''' <summary>
    ''' Hardness values; Cal_HardeningFactor_ZW sets both to 500 before using them.
    ''' </summary>
    Dim HB1 As Double = 0
    Dim HB2 As Double = 0
    Dim ZS1 As Double = 0
    Dim ZS2 As Double = 0
    Dim ZR1 As Double = 0
    Dim ZR2 As Double = 0
    Dim Levis_F1 As Double = 0
    Dim Levis_F2 As Double = 0
    Dim Mu1 As Double = 0
    Dim Mu2 As Double = 0
    Dim CV As Double = 0

#End Region

    '#################################################
    '###   Strength Validation Of Pinion And Gear  ###
    '#################################################


#Region "Pitting Strength Validation Variables"

    Dim FS_PinPit As Double = 0
    Dim FS_gearPit As Double = 0
    Dim FS_PinPit_last = Nothing
    Dim FS_gearPit_last = Nothing
    ''' <summary>
    ''' Set to 1 by For_ContactStress when both pitting safety factors reach 1, else 0.
    ''' GetStrengthValidation needs this flag and Flag_Bend both at 1.
    ''' </summary>
    Dim Flag_Pitting As Short = 0
#End Region

    Dim Flag_Bend As Short = 0
    Dim Y_theta As Double = 0
    Dim Y_Z As Double = 0
    Dim K_o As Double = 0
    Dim K_s1 As Double = 0
    Dim K_s2 As Double = 0
    Dim Z_Geo As Double = 0
    ''' <summary>
    ''' Working pitch diameter of the pinion, set only in the ANSI branch of
    ''' Cal_FaceLoadFactor_KHbeta and read by the ANSI contact stress formula, which therefore has
    ''' to come after that routine.
    ''' </summary>
    Dim d_w1 As Double = 0
    Dim K_B As Double = 0
    Dim Y_J As Double = 0

#Region "Bending Strength Validation Variables"

    Dim FS_Pinbend As Double = 0 'Pinion Bending Safty Factor
    Dim FS_Gearbend As Double = 0

    Dim FS_Pinbend_last As Double = 0
    Dim FS_Gearbend_last As Double = 0
    ''' <summary>
    ''' Bending load factors: KF_beta from Cal_FaceLoadFactor_KFbeta, KF_alpha copied from KH_alpha
    ''' in For_BendingStress.
    ''' </summary>
    Dim KF_alpha As Double = 0
    Dim KF_beta As Double = 0
    Dim YNT_1 As Double = 0
    Dim YNT_2 As Double = 0

    ''' <summary>
    ''' Tooth form factor YFa, root chord sFn/m and bending arm hFa/m for pinion (1) and rack (2),
    ''' all produced by Cal_FormFactor_YFa; Cal_StressCorrFactor_YSa reads the chord and arm
    ''' afterwards.
    ''' </summary>
    Dim YFa1 As Double = 0
    Dim YFa2 As Double = 0
    Dim SFn1_mn As Double = 0
    Dim SFn2_mn As Double = 0
    Dim hfa1_mn As Double = 0
    Dim hfa2_mn As Double = 0


    Dim YSa1 As Double = 0
    Dim YSa2 As Double = 0
    Dim Ydelta_1 As Double = 0
    Dim Ydelta_2 As Double = 0
    Dim YX1 As Double = 0
    Dim YX2 As Double = 0

    Dim YR As Double = 0
    Dim YK1 As Double = 0
    Dim YK2 As Double = 0

    Dim La1 As Double = 0 'Load application point
    Dim La2 As Double = 0
    Dim qn1 As Double = 0
    Dim qn2 As Double = 0
    Dim Y_sigma As Double = 0
    Dim Y_beta As Double = 0

    Dim Yn1 As Double = 0
    Dim Yn2 As Double = 0
    Dim YR1 As Double = 0
    Dim YR2 As Double = 0
    Dim YS1 As Double = 0
    Dim YS2 As Double = 0

#End Region

    '###########################################################
    '###   Calculate Pinion And Rack Contact Stress Factor   ###
    '###########################################################

    Dim C_Gama As Double = 0
    ''' <summary>
    ''' Single-pair stiffness c′: computed in Cal_C_Gama for ISO and JIS, fixed at 14 for DIN, left
    ''' untouched for ANSI, so it is 0 there after ClearAllVariables.
    ''' </summary>
    Dim C_dash As Double = 0
    Dim Y_p As Double = 0
    ''' <summary>
    ''' Running-in allowance: the mean of Y_alpha1 (pinion) and Y_alpha2 (rack), set by
    ''' Cal_RunAllowance_YAlpha, which only the ISO/DIN/JIS branch of the dynamic factor calls.
    ''' </summary>
    Dim Y_alpha As Double = 0
    Dim Y_alpha1 As Double = 0
    Dim Y_alpha2 As Double = 0
    ''' <summary>
    ''' Resonance speed from the ISO/DIN/JIS dynamic-factor branch; GetOutputsAll reports it as
    ''' ResonanceSpeedOut.
    ''' </summary>
    Dim N_E1 As Double = 0
    ''' <summary>
    ''' Circumferential velocity copied in GetStrengthValidation; the velocity factor, the ANSI
    ''' dynamic factor and the run-in allowance caps all read it.
    ''' </summary>
    Dim v As Double = 0

    '##########################################################
    '###   Calculate Pinion And Rack Root Shape Form Facor  ###
    '##########################################################

#Region "Root Shape Form Facor Variables"

    ' f,g Errors for Rectangular Rack
    Dim fptP As Double = 0
    ''' <summary>
    ''' Pitch deviations looked up by accuracy grade: fpt from table RackGear_FPB, fpb = fpt × cos
    ''' αwt. GetOutputsAll reports them divided by 1000.
    ''' </summary>
    Dim fpbP As Double = 0
    Dim fptG As Double = 0
    Dim fpbG As Double = 0
    ''' <summary>
    ''' Mesh misalignment before (F_bx) and after running-in (F_by), plus FH_beta from table
    ''' RackGear_FHB; all are set in the ISO/DIN/JIS branch of Cal_FaceLoadFactor_KHbeta.
    ''' </summary>
    Dim F_bx As Double = 0
    Dim F_by As Double = 0
    Dim FH_beta As Double = 0
    ''' <summary>
    ''' Accuracy grade from the caller. It names the column read in each lookup ("GA_" followed by
    ''' the grade) and decides whether K_P is computed in the dynamic factor (grade 6 or lower).
    ''' </summary>
    Dim GearAccuracy As Short = 0
    ''' <summary>
    ''' Bucket indexes written by Cal_RefDiaRange, Cal_ModuleRange and Cal_FaceWidthRange; they pick
    ''' the table row. A value outside every bucket leaves the earlier index in place.
    ''' </summary>
    Dim RefDiaRange As Short = 0
    Dim ModuleRange As Short = 0
    Dim FaceWidthRange As Short = 0

#End Region

    Dim Str_flag As Short = 0

#Region "Flags and Errors Variables"

    ''' <summary>
    ''' FailureString collects DesignFailure codes as text, each normally followed by "##", and is
    ''' returned as FailureReasonNumbersOut. FailureNumber holds the last strength failure code.
    ''' </summary>
    Dim FailureNumber As Integer = 0
    Dim FailureString As String = ""
    ''' <summary>
    ''' Reference pressure angle in degrees, copied from the input. The base pitch, the involute in
    ''' the tooth thickness and the straight-rack tooth thickness read this copy.
    ''' </summary>
    Dim PressureAngleCal As Double = 0

#End Region


    ''' <summary>
    ''' Rack form: a straight rack, a sector of an external gear or a sector of an internal gear. It
    ''' selects the geometry routine, the tip and root formulas, the contact ratio limits, the
    ''' dynamics formulas and several factor variants.
    ''' </summary>
    Enum RackType
        RectangularRack = 0
        CircularRackExternal = 1
        CircularRackInternal = 2
    End Enum

    ''' <summary>
    ''' FindCenterDistance takes the pinion tooth count and the ratio and derives the center
    ''' distance; FindNoOfTeeth takes the desired center distance and the ratio and derives tooth
    ''' counts by truncation.
    ''' </summary>
    Enum enumGeometricalCalculations
        FindCenterDistance = 0
        FindNoOfTeeth = 1
    End Enum


    ''' <summary>
    ''' Standard gives a pinion face width of 16 modules and a rack face width of 15; User takes
    ''' both from the caller.
    ''' </summary>
    Enum RackFaceWidth
        Standard = 0   'FaceWidth=16m
        User = 1       'FaceWidth=User inputed
    End Enum

    ''' <summary>
    ''' Standard derives the profile shifts from the operating pressure angle in GetFinalCorrection;
    ''' User takes the pinion and rack corrections as given.
    ''' </summary>
    Enum RackUnitCorrection
        Standard = 0  ' X=1
        User = 1      'X=user defined
    End Enum

    ''' <summary>
    ''' How RackSpanCalculation fixes the number of rack teeth: from a given count, or from the
    ''' travel (linear or angular), returning the matching rack length or sector angle.
    ''' </summary>
    Enum SpanCalculation
        FindNoOfTeethOnRack = 0
        FindAngularRackTravel = 1
        FindLinearRackTravel = 2
    End Enum


    ''' <summary>
    ''' Rating method. Values 2–4 share the ISO-style formulas (only C_dash differs for DIN), 1 uses
    ''' the AGMA-style ones. The integer is also what OpenConnection receives.
    ''' </summary>
    Enum Standards
        ANSI = 1
        ISO = 2
        DIN = 3
        JIS = 4
    End Enum

    ''' <summary>
    ''' Codes appended to FailureString. Two members share the value 5, so a 5 can mean too few
    ''' teeth on either the rack or the pinion; 13 is the center-distance check in
    ''' Main_RackCalculations.
    ''' </summary>
    Enum DesignFailure
        The_Contact_Ratio_does_not_lie_within_recommended_operational_limit = 1
        The_Mounting_hole_diameter_of_Pinion_is_too_large = 2
        The_Mounting_hole_diameter_of_Rack_is_too_large = 3
        Rack_Sector_Angle_should_be_within_0_to_360_Degree_Change_Rack_inputs = 4
        Number_of_Teeth_on_Rack_is_not_enough_for_Continuous_Contact_Change_Rack_inputs = 5
        Gear_ratio_is_less_than_1_Change_Rack_inputs = 6
        Given_Center_Distance_is_too_small_to_accomodate_gears_with_given_Module_and_Ratio = 13
        Number_of_Teeth_on_Pinion_is_not_enough_for_Continuous_Contact = 5
        Strength_Pinion_BendingFailure = 7
        Strength_Rack_BendingFailure = 8
        Strength_Pinion_PittingFailure = 9
        Strength_Rack_PittingFailure = 10

    End Enum


#Region "OutputVariables"

    'Geometric Outputs
    Dim GearRatioOut As Double
    Dim ModuleOut As Double
    Dim ContactRatioOut As Double
    ''' <summary>
    ''' Center distance after profile shift: CenterDistanceCal plus module × (pinion + rack
    ''' correction), or module × (rack − pinion correction) as finally set for internal racks in
    ''' GetCalculatedParameters.
    ''' </summary>
    Dim ProductCenterDistanceOut As Double
    Dim BaseCircularPitchOut As Double

    'Performance Rating
    Dim DesignPowerOut As Double
    Dim TotalUnitCorrectionOut As Double
    Dim OperatingPressureAngleOut As Double
    Dim UnitCorrectionRackOut As Double
    Dim UnitCorrectionPinionOut As Double
    Dim SpeedRackOut As Double
    Dim SpeedPinionOut As Double
    Dim TorqueRackOut As Double
    Dim TorquePinionOut As Double
    Dim NoOfTeethRackOut As Integer
    Dim NoOfTeethPinionOut As Integer
    Dim FaceWidthPinionOut As Double
    Dim FaceWidthRackOut As Double
    Dim RevolutionsPinionOut As Double
    Dim AllowableBendingStressOut As Double
    Dim SaftyFactorInBendingOut As Double
    Dim AllowablePittingStressOut As Double
    Dim SaftyFactorInPitting As Double
    Dim TangentialForceOut As Double
    Dim RadialForceOut As Double
    Dim NormalForceOut As Double
    Dim CircumferentialVelocityOut As Double
    Dim ResonanceSpeedOut As Double

    'Rack And Pinion Dimensions
    Dim BaseDiameterRackOut As Double
    Dim BaseDiameterPinionOut As Double
    Dim TipDiameterRackOut As Double
    Dim TipDiameterPinionOut As Double
    Dim PitchDiameterRackOut As Double
    Dim PitchDiameterPinionOut As Double
    Dim RootDiameterRackOut As Double
    Dim RootDiameterPinionOut As Double
    Dim WorkingPitchDiameterRackOut As Double
    Dim WorkingPitchDiameterPinionOut As Double
    Dim ToothThicknessRackOut As Double
    Dim ToothThicknessPinionOut As Double
    Dim RootFilletRackOut As Double
    Dim RootFilletPinionOut As Double
    Dim MaxCalRootRadius As Double
    ''' <summary>
    ''' Sector angle of the rack in degrees, rack teeth / full-circle teeth × 360; the circular-rack
    ''' speed formula divides by it.
    ''' </summary>
    Dim RackSectorAngleRackOut As Double
    Dim RectangularRackLengthRackOut As Double
    Dim AddendumOut As Double
    Dim DedendumOut As Double
    Dim ToothHeightOut As Double
    Dim CircularPitchPinionOut As Double

    'Success or Failure 
    Dim StrengthValidationOut As Boolean
    Dim CalculationsPerformedOut As Boolean
    ''' <summary>
    ''' Cleared to False by any geometry or bore failure; later stages skip their work while it is
    ''' False. Main_RackCalculations sets it back to True at the start of each call.
    ''' </summary>
    Dim IsGeometryCorrect As Boolean = True

#End Region


    'Main Subroutine Calculations
    Friend Function Main_RackCalculations(ByVal StdChosenIn As Standards, ByVal GeometricalCalculationsIn As enumGeometricalCalculations, _
                                          ByVal TypeOfRackIn As RackType, ByVal RackSpanCalculationIn As SpanCalculation, _
                                          ByVal UnitCorrectionIn As RackUnitCorrection, ByVal FaceWidthIn As RackFaceWidth, _
                                          ByVal DesiredGearRatioIn As Double, ByVal PressureAngleIn As Double, ByVal ModuleIn As Double, _
                                          ByVal DesiredCenterDistanceIn As Double, ByVal ApplicationFactorIn As Double, _
                                          ByVal GearAccuracyIn As Double, ByVal EfficiencyIn As Double, _
                                          ByVal NoOfTeethRackIn As Integer, ByVal NoOfTeethPinionIn As Integer, _
                                          ByVal RootFilletRackIn As Double, ByVal RootFilletPinionIn As Double, _
                                          ByVal MountingHoleDiaRackIn As Double, ByVal MountingHoleDiaPinionIn As Double, _
                                          ByVal FaceWidthRackIn As Double, ByVal FaceWidthPinionIn As Double, _
                                          ByVal UnitCorrectionRackIn As Double, ByVal UnitCorrectionPinionIn As Double, _
                                          ByVal AngularRackTravelRackIn As Double, ByVal AngularPinionTravelIn As Double, _
                                          ByVal LinearRackTravelRackIn As Double, ByVal CycleTimeRackIn As Double, _
                                          ByVal LinearSpeedRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                          ByVal cRackMatBendingStress As Double, ByVal cRackMatContactStress As Double, _
                                          ByVal cPinionMatBendingStress As Double, ByVal cPinionMatContactStress As Double, _
                                          ByVal cRackMaterial_ID As Integer, ByVal cPinionMaterial_ID As Integer) As clsRackGearCal.OutStruct

        ' Runs in a fixed order: open the database for the chosen standard, copy inputs into
        ' module fields, reject a center distance too small for the module and ratio, run the
        ' geometry routine for the rack type and mode, rate strength, then test the mounting bores
        ' against the root diameters. Each stage runs only while IsGeometryCorrect is still True.
        ' Whether the body finishes or throws, Finally builds the result from the fields, closes
        ' the connection and clears all module state.
        Try
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")
            ' The connection depends on the standard's integer value and is requested before any
            ' input is stored.
            rado = dbObj.OpenConnection(CInt(StdChosenIn))


            ' When no connection comes back, no input is stored and CalculationsPerformedOut stays
            ' False, so the caller receives the zeroed outputs left by the previous
            ' ClearAllVariables.
            If IsNothing(rado) Then
                If rado.State = ConnectionState.Open Then
                    rado.Close()
                End If
                GoTo QuitSub
            Else

                ' These fields feed the later stages: KA enters every load factor, cRackType
                ' selects formula variants, and GearAccuracy is converted to Short for the lookup
                ' column name.
                cStdchoosen = StdChosenIn
                KA = ApplicationFactorIn
                cRackType = TypeOfRackIn
                GearAccuracy = CType(GearAccuracyIn, Short)
                cTangentialForce = TangentialForceRackIn

                ' The caller fills the four stress slots in the order bending 1, bending 2,
                ' contact 1, contact 2, where 1 is the pinion and 2 the rack.
                Sigma_Flim1 = cRackMatBendingStress
                Sigma_Flim2 = cRackMatContactStress
                Sigma_Hlim1 = cPinionMatBendingStress
                Sigma_Hlim2 = cPinionMatContactStress
                RackMaterial = cRackMaterial_ID
                PinionMaterial = cPinionMaterial_ID
                PressureAngleCal = PressureAngleIn
                ' Reset here because ClearAllVariables leaves the flag False at the end of the
                ' previous call.
                IsGeometryCorrect = True

                'Initial check for availability of space for gears
                If DesiredCenterDistanceIn <= (((DesiredGearRatioIn + 1) / DesiredGearRatioIn) * ModuleIn) Then
                    ' Triggered when the desired center distance is at most (u + 1)/u × module;
                    ' for u = 3 and m = 2 the limit is 2.667. Clearing the flag stops all
                    ' geometry, strength and bore work, so the caller gets this code with zeroed
                    ' outputs.
                    FailureString = FailureString & CStr(DesignFailure.Given_Center_Distance_is_too_small_to_accomodate_gears_with_given_Module_and_Ratio) & "##"
                    StrengthValidationOut = False
                    IsGeometryCorrect = False
                End If

                ' Each of the six routines sets the module, tooth counts, pitch diameters and face
                ' widths, calls RackSpanCalculation and then GetCalculatedParameters, unless a
                ' tooth-count or ratio check exits first. The Case Else branches leave the
                ' geometry unset.
                If IsGeometryCorrect Then
                    Select Case TypeOfRackIn

                        Case RackType.RectangularRack
                            Select Case GeometricalCalculationsIn

                                Case enumGeometricalCalculations.FindCenterDistance
                                    RectangularRack_CenterDistance(RackSpanCalculationIn, _
                                                                    FaceWidthIn, UnitCorrectionIn, _
                                                                    PressureAngleIn, ModuleIn, _
                                                                    ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                    NoOfTeethRackIn, NoOfTeethPinionIn, FaceWidthPinionIn, _
                                                                    FaceWidthRackIn, RootFilletPinionIn, RootFilletRackIn, _
                                                                    LinearRackTravelRackIn, LinearSpeedRackIn, TangentialForceRackIn, _
                                                                    UnitCorrectionPinionIn, UnitCorrectionRackIn)
                                Case enumGeometricalCalculations.FindNoOfTeeth
                                    RectangularRack_NoOfTeeth(RackSpanCalculationIn, _
                                                                    FaceWidthIn, UnitCorrectionIn, _
                                                                    PressureAngleIn, ModuleIn, _
                                                                    ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                    DesiredCenterDistanceIn, DesiredGearRatioIn, FaceWidthPinionIn, _
                                                                    FaceWidthRackIn, RootFilletPinionIn, RootFilletRackIn, _
                                                                    LinearRackTravelRackIn, LinearSpeedRackIn, TangentialForceRackIn, _
                                                                    UnitCorrectionPinionIn, UnitCorrectionRackIn, _
                                                                    NoOfTeethRackIn)
                                Case Else


                            End Select


                        Case RackType.CircularRackExternal

                            Select Case GeometricalCalculationsIn
                                Case enumGeometricalCalculations.FindCenterDistance
                                    CircularRackExternal_CenterDistance(RackSpanCalculationIn, _
                                                                     FaceWidthIn, UnitCorrectionIn, _
                                                                     PressureAngleIn, ModuleIn, _
                                                                     ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                     NoOfTeethRackIn, NoOfTeethPinionIn, DesiredGearRatioIn, _
                                                                     FaceWidthPinionIn, FaceWidthRackIn, RootFilletPinionIn, _
                                                                     RootFilletRackIn, AngularRackTravelRackIn, AngularPinionTravelIn, _
                                                                     CycleTimeRackIn, TangentialForceRackIn, UnitCorrectionPinionIn, _
                                                                     UnitCorrectionRackIn, MountingHoleDiaRackIn, MountingHoleDiaPinionIn)
                                Case enumGeometricalCalculations.FindNoOfTeeth
                                    CircularRackExternal_NoOfTeeth(RackSpanCalculationIn, _
                                                                     FaceWidthIn, UnitCorrectionIn, _
                                                                     PressureAngleIn, ModuleIn, _
                                                                     ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                     NoOfTeethRackIn, DesiredCenterDistanceIn, DesiredGearRatioIn, _
                                                                     FaceWidthPinionIn, FaceWidthRackIn, RootFilletPinionIn, _
                                                                     RootFilletRackIn, AngularRackTravelRackIn, AngularPinionTravelIn, _
                                                                     CycleTimeRackIn, TangentialForceRackIn, UnitCorrectionPinionIn, _
                                                                     UnitCorrectionRackIn, MountingHoleDiaRackIn, MountingHoleDiaPinionIn)
                                Case Else

                            End Select

                        Case RackType.CircularRackInternal

                            Select Case GeometricalCalculationsIn

                                Case enumGeometricalCalculations.FindCenterDistance
                                    CircularRackInternal_CenterDistance(RackSpanCalculationIn, _
                                                                     FaceWidthIn, UnitCorrectionIn, _
                                                                     PressureAngleIn, ModuleIn, _
                                                                     ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                     NoOfTeethRackIn, NoOfTeethPinionIn, DesiredGearRatioIn, _
                                                                     FaceWidthPinionIn, FaceWidthRackIn, RootFilletPinionIn, _
                                                                     RootFilletRackIn, AngularRackTravelRackIn, AngularPinionTravelIn, _
                                                                     CycleTimeRackIn, TangentialForceRackIn, UnitCorrectionPinionIn, _
                                                                     UnitCorrectionRackIn)
                                Case enumGeometricalCalculations.FindNoOfTeeth
                                    CircularRackInternal_NoOfTeeth(RackSpanCalculationIn, _
                                                                     FaceWidthIn, UnitCorrectionIn, _
                                                                     PressureAngleIn, ModuleIn, _
                                                                     ApplicationFactorIn, GearAccuracyIn, EfficiencyIn, _
                                                                     NoOfTeethRackIn, DesiredCenterDistanceIn, DesiredGearRatioIn, _
                                                                     FaceWidthPinionIn, FaceWidthRackIn, RootFilletPinionIn, _
                                                                     RootFilletRackIn, AngularRackTravelRackIn, AngularPinionTravelIn, _
                                                                     CycleTimeRackIn, TangentialForceRackIn, UnitCorrectionPinionIn, _
                                                                     UnitCorrectionRackIn)
                                Case Else

                            End Select


                    End Select
                End If

                ' Strength rating needs diameters, velocity and the open connection, so it runs
                ' only after geometry succeeded; a geometry failure leaves StrengthValidationOut
                ' False.
                If IsGeometryCorrect Then
                    StrengthValidationOut = GetStrengthValidation()
                End If

                If IsGeometryCorrect Then

                    ' A pinion bore has to stay below root diameter − 4.5 modules: with a 35 mm
                    ' root and module 2 the limit is 26 mm, so a 26 mm bore fails. The test runs
                    ' after strength rating, so a failing bore also turns a passing strength
                    ' result into False.
                    If MountingHoleDiaPinionIn >= (RootDiameterPinionOut - (4.5 * ModuleOut)) Then
                        FailureString = FailureString & CStr(DesignFailure.The_Mounting_hole_diameter_of_Pinion_is_too_large) & "##"
                        StrengthValidationOut = False
                        IsGeometryCorrect = False
                    End If

                    ' Only the external circular rack has its bore tested against its own root
                    ' diameter.
                    If ((cRackType = RackType.CircularRackExternal) AndAlso (MountingHoleDiaRackIn >= (RootDiameterRackOut - (4.5 * ModuleOut)))) Then
                        FailureString = FailureString & CStr(DesignFailure.The_Mounting_hole_diameter_of_Rack_is_too_large) & "##"
                        StrengthValidationOut = False
                        IsGeometryCorrect = False
                    End If

                End If

                ' Reached when the connection opened and nothing threw, whether or not the design
                ' passed its checks.
                CalculationsPerformedOut = True

            End If
QuitSub:
        Catch ex As Exception
            ' Any exception, including a failing table query, marks the run as not performed;
            ' fields already filled are still returned by Finally.
            CalculationsPerformedOut = False
        Finally
            ' Built before ClearAllVariables so the result captures this run's fields.
            Main_RackCalculations = GetOutputsAll()
            If Not IsNothing(rado) AndAlso rado.State = ConnectionState.Open Then
                rado.Close()
            End If
            ' Every module field is reset so the next call starts clean; all calls share this one
            ' set of fields.
            ClearAllVariables()
        End Try
    End Function

    ''' <summary>
    ''' Geometry for a straight rack when the pinion tooth count is given. The rack is treated as a
    ''' mate with the pinion's tooth count and zero pitch diameter, so the ratio is 1 and the
    ''' theoretical center distance is the pinion pitch radius: m = 2, z = 20 give d = 40 and a =
    ''' 20. The computed distance is passed on as the desired one, so GetFinalCorrection sees a
    ''' ratio of 1 and keeps the operating pressure angle equal to the reference angle.
    ''' </summary>
    Private Sub RectangularRack_CenterDistance(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cNoOfTeethRackIn As Double, _
                                        ByVal cNoOfTeethPinionIn As Double, ByVal cFaceWidthPinionIn As Double, _
                                        ByVal cFaceWidthRackIn As Double, ByVal cRootFilletPinionIn As Double, _
                                        ByVal cRootFilletRackIn As Double, ByVal cLinearRackTravelRackIn As Double, _
                                        ByVal LinearSpeedRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                        ByVal cUnitCorrectionPinionIn As Double, ByVal cUnitCorrectionRackIn As Double)

        ModuleOut = cModuleIn
        CircularPitchPinionOut = (ModuleOut * PI)
        NoOfTeethPinionOut = CInt(cNoOfTeethPinionIn)
        ' Setting the full-circle count to the pinion count keeps GearRatioOut at 1 and lets the
        ' profile-shift split treat the rack like an equal mating gear.
        EffectiveNoOfTeethRackCal = NoOfTeethPinionOut * 1

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut



        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If

        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        ' A rack pitch diameter of 0 makes the distance below equal to the pinion pitch radius;
        ' later rack diameters for this type stay 0.
        PitchDiameterRackOut = 0

        'Center Distance
        CenterDistanceCal = ((PitchDiameterRackOut + PitchDiameterPinionOut) / 2)


        'Rack Geometry Calculations
        RackSpanCalculation(RackType.RectangularRack, CInt(cRackSpanCalculationIn), _
                            cNoOfTeethRackIn, 0, cLinearRackTravelRackIn)

        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                ' Standard widths are 16 modules for the pinion and 15 for the rack, 32 mm and 30
                ' mm at module 2.
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters

        GetCalculatedParameters(RackType.RectangularRack, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, CenterDistanceCal, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, 0, 0, LinearSpeedRackIn)

    End Sub

    ''' <summary>
    ''' Geometry for a straight rack when the desired center distance is given. The pinion tooth
    ''' count is the whole part of 2a/m, so a = 20.5 and m = 2 give z = 20 and a theoretical
    ''' distance of 20. The desired distance, not the theoretical one, goes on to
    ''' GetCalculatedParameters, so the gap between them shows up as a larger operating pressure
    ''' angle and profile shift.
    ''' </summary>
    Private Sub RectangularRack_NoOfTeeth(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cDesiredCenterDistanceIn As Double, _
                                        ByVal cDesiredGearRatioIn As Double, ByVal cFaceWidthPinionIn As Double, _
                                        ByVal cFaceWidthRackIn As Double, ByVal cRootFilletPinionIn As Double, _
                                        ByVal cRootFilletRackIn As Double, ByVal cLinearRackTravelRackIn As Double, _
                                        ByVal LinearSpeedRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                        ByVal cUnitCorrectionPinionIn As Double, ByVal cUnitCorrectionRackIn As Double, _
                                        ByVal cNoOfTeethRackIn As Double)

        ModuleOut = cModuleIn
        CircularPitchPinionOut = CDbl(ModuleOut * PI)
        ' Int drops the fraction before CInt converts, so the count never rounds up: 2 × 20.5 / 2
        ' = 20.5 gives 20.
        NoOfTeethPinionOut = CInt(Int(2 * cDesiredCenterDistanceIn / ModuleOut))

        ' Fewer than three pinion teeth ends the routine before any diameter is set; the cleared
        ' flag makes later stages skip.
        If NoOfTeethPinionOut < 3 Then
            FailureString = FailureString & CStr(DesignFailure.Number_of_Teeth_on_Pinion_is_not_enough_for_Continuous_Contact)
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If
        ' Equal counts keep the ratio at 1, as in the given-teeth variant.
        EffectiveNoOfTeethRackCal = NoOfTeethPinionOut

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut

        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If


        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        PitchDiameterRackOut = 0

        'Center Distance
        CenterDistanceCal = ((PitchDiameterRackOut + PitchDiameterPinionOut) / 2)


        'Rack Geometry Calculations
        'Purpose: No of Teeth from get angular travel from rack; in case of circular rack and
        'get Linear travel of rack in case of rectangular rack.
        RackSpanCalculation(RackType.RectangularRack, CInt(cRackSpanCalculationIn), _
                            cNoOfTeethRackIn, 0, cLinearRackTravelRackIn)

        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters
        GetCalculatedParameters(RackType.RectangularRack, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, cDesiredCenterDistanceIn, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, 0, 0, LinearSpeedRackIn)
    End Sub


    ''' <summary>
    ''' Geometry for an external circular rack when pinion teeth and ratio are given. The
    ''' full-circle rack count is z1 × u: m = 2, z1 = 20, u = 3 give 60 teeth, pitch diameters 40
    ''' and 120 and a center distance of 80. The computed distance is passed on as the desired one,
    ''' so the operating pressure angle equals the reference angle unless the caller chose User
    ''' corrections.
    ''' </summary>
    Private Sub CircularRackExternal_CenterDistance(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cNoOfTeethRackIn As Double, _
                                        ByVal cNoOfTeethPinionIn As Double, ByVal cDesiredGearRatioIn As Double, _
                                        ByVal cFaceWidthPinionIn As Double, _
                                        ByVal cFaceWidthRackIn As Double, ByVal cRootFilletPinionIn As Double, _
                                        ByVal cRootFilletRackIn As Double, ByVal cAngularRackTravelRackIn As Double, _
                                        ByVal cAngularPinionTravelIn As Double, ByVal cCycleTimeRackIn As Double, _
                                        ByVal TangentialForceRackIn As Double, ByVal cUnitCorrectionPinionIn As Double, _
                                        ByVal cUnitCorrectionRackIn As Double, _
                                        ByVal MountingHoleDiaRackIn As Double, ByVal MountingHoleDiaPinionIn As Double)

        ModuleOut = cModuleIn
        CircularPitchPinionOut = ModuleOut * PI
        '-----------------------------------------Start----------------------------------
        NoOfTeethPinionOut = CInt(cNoOfTeethPinionIn)
        ' The product stays a Double and may be fractional: 20 × 2.5 gives 50, while 21 × 2.5
        ' gives 52.5, and diameters and ratios use it as is.
        EffectiveNoOfTeethRackCal = NoOfTeethPinionOut * cDesiredGearRatioIn

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut
        ' A ratio below 1 stops the routine before any diameter is set.
        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If


        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        ' The rack pitch diameter is module × full-circle count, 2 × 60 = 120 mm in the example
        ' above.
        PitchDiameterRackOut = ModuleOut * EffectiveNoOfTeethRackCal

        'Center Distance
        CenterDistanceCal = (PitchDiameterRackOut + PitchDiameterPinionOut) / 2


        'Rack Geometry Calculations
        'Purpose: No of Teeth from get angular travel from rack; in case of circular rack and
        'get Linear travel of rack in case of rectangular rack.
        RackSpanCalculation(RackType.CircularRackExternal, CInt(cRackSpanCalculationIn), _
                                     cNoOfTeethRackIn, cAngularRackTravelRackIn, 0)


        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                ' Standard face widths, as in the straight-rack routines: 16 and 15 modules.
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters

        GetCalculatedParameters(RackType.CircularRackExternal, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, CenterDistanceCal, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, _
                                MountingHoleDiaRackIn, MountingHoleDiaPinionIn, 0, cCycleTimeRackIn)

    End Sub

    ''' <summary>
    ''' Geometry for an external circular rack when the desired center distance and ratio are given.
    ''' Both counts are truncated shares of 2a/m: a = 81, m = 2, u = 3 give 2a/m = 81, z1 =
    ''' Int(20.25) = 20 and z2 = Int(60.75) = 60. The theoretical distance becomes 80 while 81 is
    ''' passed on, so GetFinalCorrection takes up the extra millimetre through the operating
    ''' pressure angle and the profile shifts.
    ''' </summary>
    Private Sub CircularRackExternal_NoOfTeeth(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cNoOfTeethRackIn As Double, _
                                        ByVal cDesiredCenterDistanceIn As Double, ByVal cDesiredGearRatioIn As Double, _
                                        ByVal cFaceWidthPinionIn As Double, ByVal cFaceWidthRackIn As Double, _
                                        ByVal cRootFilletPinionIn As Double, ByVal cRootFilletRackIn As Double, _
                                        ByVal cAngularRackTravelRackIn As Double, ByVal cAngularPinionTravelIn As Double, _
                                        ByVal cCycleTimeRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                        ByVal cUnitCorrectionPinionIn As Double, _
                                        ByVal cUnitCorrectionRackIn As Double, _
                                        ByVal MountingHoleDiaRackIn As Double, ByVal MountingHoleDiaPinionIn As Double)

        ModuleOut = cModuleIn
        CircularPitchPinionOut = CDbl(ModuleOut * PI)
        ' The pinion count is the truncated share 1/(u + 1) of 2a/m.
        NoOfTeethPinionOut = CInt(Int(2 * cDesiredCenterDistanceIn / ModuleOut * (1 / (cDesiredGearRatioIn + 1))))

        ' Fewer than three pinion teeth stops the routine before the rack count is formed.
        If NoOfTeethPinionOut < 3 Then
            FailureString = FailureString & CStr(DesignFailure.Number_of_Teeth_on_Pinion_is_not_enough_for_Continuous_Contact)
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub

        End If
        ' The rack count is truncated separately from the pinion count, so the achieved ratio
        ' z2/z1 can differ from the desired one; GearRatioOut records the achieved value.
        EffectiveNoOfTeethRackCal = Int((2 * cDesiredCenterDistanceIn / ModuleOut * (cDesiredGearRatioIn / (cDesiredGearRatioIn + 1))))

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut
        ' Tested on the achieved ratio after truncation.
        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If

        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        ' Pitch diameters from the truncated counts; in the example they are 40 and 120, giving a
        ' theoretical distance of 80.
        PitchDiameterRackOut = ModuleOut * EffectiveNoOfTeethRackCal

        'Center Distance
        CenterDistanceCal = ((PitchDiameterRackOut + PitchDiameterPinionOut) / 2)


        'Rack Geometry Calculations

        RackSpanCalculation(RackType.CircularRackExternal, CInt(cRackSpanCalculationIn), _
                                     cNoOfTeethRackIn, cAngularRackTravelRackIn, 0)


        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                ' Standard face widths: 16 modules for the pinion, 15 for the rack.
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters

        GetCalculatedParameters(RackType.CircularRackExternal, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, _
                                cDesiredCenterDistanceIn, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, _
                                MountingHoleDiaRackIn, MountingHoleDiaPinionIn, 0, cCycleTimeRackIn)
    End Sub

    ''' <summary>
    ''' Geometry for an internal circular rack when pinion teeth and ratio are given. It follows the
    ''' external routine except that the theoretical center distance is half the difference of the
    ''' pitch diameters: z1 = 20, u = 3, m = 2 give (120 − 40)/2 = 40. The computed distance is
    ''' passed on as the desired one, so the operating pressure angle equals the reference angle.
    ''' </summary>
    Private Sub CircularRackInternal_CenterDistance(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cNoOfTeethRackIn As Double, _
                                        ByVal cNoOfTeethPinionIn As Double, ByVal cDesiredGearRatioIn As Double, _
                                        ByVal cFaceWidthPinionIn As Double, ByVal cFaceWidthRackIn As Double, _
                                        ByVal cRootFilletPinionIn As Double, ByVal cRootFilletRackIn As Double, _
                                        ByVal cAngularRackTravelRackIn As Double, ByVal cAngularPinionTravelIn As Double, _
                                        ByVal cCycleTimeRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                        ByVal cUnitCorrectionPinionIn As Double, ByVal cUnitCorrectionRackIn As Double)

        ModuleOut = cModuleIn
        CircularPitchPinionOut = ModuleOut * PI
        NoOfTeethPinionOut = CInt(cNoOfTeethPinionIn)
        ' The full-circle count is z1 × u, kept as a Double.
        EffectiveNoOfTeethRackCal = NoOfTeethPinionOut * cDesiredGearRatioIn

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut
        ' A ratio below 1 stops the routine before any diameter is set.
        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If

        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        ' The pinion runs inside the rack circle, so the distance below subtracts the pinion
        ' diameter instead of adding it.
        PitchDiameterRackOut = ModuleOut * EffectiveNoOfTeethRackCal

        'Center Distance
        CenterDistanceCal = (PitchDiameterRackOut - PitchDiameterPinionOut) / 2


        'Rack Geometry Calculations
        'Purpose: No of Teeth from get angular travel from rack; in case of circular rack and
        'get Linear travel of rack in case of rectangular rack.
        RackSpanCalculation(RackType.CircularRackInternal, CInt(cRackSpanCalculationIn), _
                                     cNoOfTeethRackIn, cAngularRackTravelRackIn, 0)

        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                ' Standard face widths: 16 modules for the pinion, 15 for the rack.
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters

        GetCalculatedParameters(RackType.CircularRackInternal, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, CenterDistanceCal, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, 0, 0, 0, cCycleTimeRackIn)


    End Sub

    ''' <summary>
    ''' Geometry for an internal circular rack when the desired center distance and ratio are given.
    ''' Tooth counts use u − 1 in the denominator: a = 40, m = 2, u = 3 give 2a/m = 40, z1 = Int(20)
    ''' = 20 and z2 = Int(60) = 60. A ratio below 1 makes the pinion count negative, which fails the
    ''' three-teeth test; a ratio of exactly 1 divides by zero, and converting the infinite result
    ''' raises an exception that ends the run through the handler in Main_RackCalculations.
    ''' </summary>
    Private Sub CircularRackInternal_NoOfTeeth(ByVal cRackSpanCalculationIn As SpanCalculation, _
                                        ByVal cFaceWidthIn As RackFaceWidth, ByVal cUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal cPressureAngleIn As Double, ByVal cModuleIn As Double, _
                                        ByVal cApplicationFactorIn As Double, ByVal cGearaccuracyIn As Double, _
                                        ByVal cEfficiencyIn As Double, ByVal cNoOfTeethRackIn As Double, _
                                        ByVal cDesiredCenterDistanceIn As Double, ByVal cDesiredGearRatioIn As Double, _
                                        ByVal cFaceWidthPinionIn As Double, ByVal cFaceWidthRackIn As Double, _
                                        ByVal cRootFilletPinionIn As Double, ByVal cRootFilletRackIn As Double, _
                                        ByVal cAngularRackTravelRackIn As Double, ByVal cAngularPinionTravelIn As Double, _
                                        ByVal cCycleTimeRackIn As Double, ByVal TangentialForceRackIn As Double, _
                                        ByVal cUnitCorrectionPinionIn As Double, ByVal cUnitCorrectionRackIn As Double)

        ModuleOut = cModuleIn
        ' Circular pitch π m, 6.283 mm at module 2.
        CircularPitchPinionOut = CDbl(ModuleOut * PI)
        'Condition To fullfill Number Pinion teeth should >=3
        NoOfTeethPinionOut = CInt(Int(2 * cDesiredCenterDistanceIn / ModuleOut * (1 / (cDesiredGearRatioIn - 1))))

        ' Fewer than three pinion teeth stops the routine before the rack count is formed.
        If NoOfTeethPinionOut < 3 Then
            FailureString = FailureString + CStr(DesignFailure.Number_of_Teeth_on_Pinion_is_not_enough_for_Continuous_Contact)
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub

        End If
        ' Rack count as the truncated share u/(u − 1) of 2a/m, formed independently of the pinion
        ' count.
        EffectiveNoOfTeethRackCal = Int((2 * cDesiredCenterDistanceIn / ModuleOut * (cDesiredGearRatioIn / (cDesiredGearRatioIn - 1))))

        'Gear Ratio 
        GearRatioOut = EffectiveNoOfTeethRackCal / NoOfTeethPinionOut
        ' Tested on the achieved ratio after truncation.
        If GearRatioOut < 1 Then
            FailureString = FailureString & CStr(DesignFailure.Gear_ratio_is_less_than_1_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
            Exit Sub
        End If


        'Pitch Diameter 
        PitchDiameterPinionOut = ModuleOut * NoOfTeethPinionOut
        ' The rack pitch diameter exceeds the pinion's, so the distance below is positive for any
        ' passing ratio.
        PitchDiameterRackOut = ModuleOut * EffectiveNoOfTeethRackCal

        'Center Distance 
        CenterDistanceCal = (PitchDiameterRackOut - PitchDiameterPinionOut) / 2


        'Rack Geometry Calculations
        'Purpose: No of Teeth from get angular travel from rack; in case of circular rack and
        'get Linear travel of rack in case of rectangular rack.

        RackSpanCalculation(RackType.CircularRackInternal, CInt(cRackSpanCalculationIn), _
                            cNoOfTeethRackIn, cAngularRackTravelRackIn, 0)


        'Face Width Calculations
        Select Case cFaceWidthIn
            Case RackFaceWidth.Standard
                ' Standard face widths: 16 modules for the pinion, 15 for the rack.
                FaceWidthPinionOut = CDbl(16 * ModuleOut)
                FaceWidthRackOut = CDbl(15 * ModuleOut)

            Case RackFaceWidth.User
                FaceWidthPinionOut = cFaceWidthPinionIn
                FaceWidthRackOut = cFaceWidthRackIn
        End Select

        'Get Calculated Parameters

        GetCalculatedParameters(RackType.CircularRackInternal, cUnitCorrectionIn, _
                                cEfficiencyIn, cPressureAngleIn, cDesiredCenterDistanceIn, _
                                cRootFilletPinionIn, cRootFilletRackIn, TangentialForceRackIn, _
                                cUnitCorrectionPinionIn, cUnitCorrectionRackIn, 0, 0, 0, cCycleTimeRackIn)

    End Sub

    ''' <summary>
    ''' Turns the tooth counts and pitch diameters left by a geometry routine into the remaining
    ''' geometry and dynamics. It first fixes the operating pressure angle, profile shifts and
    ''' corrected center distance through GetFinalCorrection, then forms tip, base, root and working
    ''' diameters per rack type, the contact ratio and its limits, tooth thicknesses, clamped root
    ''' fillets and finally speeds, torques, power and mesh forces. Nothing runs if an earlier check
    ''' already cleared IsGeometryCorrect; a contact ratio outside its limits clears the flag for
    ''' the strength stage while the outputs below are still computed.
    ''' </summary>
    Private Sub GetCalculatedParameters(ByVal sRackTypeFlag As RackType, _
                                        ByVal sUnitCorrectionIn As RackUnitCorrection, _
                                        ByVal sEfficiencyIn As Double, _
                                        ByVal sPressureAngleIn As Double, _
                                        ByVal sDesiredCenterDistanceIn As Double, _
                                        ByVal sRootFilletPinionIn As Double, _
                                        ByVal sRootFilletRackIn As Double, _
                                        ByVal sTangentialForceRackIn As Double, _
                                        ByVal sUnitCorrectionPinionIn As Double, _
                                        ByVal sUnitCorrectionRackIn As Double, _
                                        Optional ByVal MountingHoleDiaRackIn As Double = 0, _
                                        Optional ByVal MountingHoleDiaPinionIn As Double = 0, _
                                        Optional ByVal sLinearSpeedRackIn As Double = 0, _
                                        Optional ByVal sCycleTimeIn As Double = 0)

        ' Skips everything when a span, tooth or ratio check already failed; outputs then keep
        ' whatever the geometry routine set.
        If IsGeometryCorrect Then

            'Pinion Rack Dimensions
            '-----------------------------------------Start----------------------------------
            AddendumOut = ModuleOut
            ' Addendum m and dedendum 1.25 m give a tooth height of 2.25 m, 4.5 mm at module 2.
            DedendumOut = 1.25 * ModuleOut
            ToothHeightOut = (AddendumOut + DedendumOut)
            CircularPitchPinionOut = PI * ModuleOut
            ' Base pitch pb = π m cos α; at m = 2 and 20° it is 5.904 mm, and the contact ratio
            ' divides by it.
            BaseCircularPitchOut = CircularPitchPinionOut * Cos(PressureAngleCal * (PI / 180))


            'Final Unit Correction And Center Distance Calculations
            GetFinalCorrection(sRackTypeFlag, sUnitCorrectionIn, sDesiredCenterDistanceIn, _
                                       sUnitCorrectionPinionIn, sUnitCorrectionRackIn, sPressureAngleIn)

            'Pinion Rack Dimensions
            'Purpose: Calculates Base Diameter,Tip Diameter,Pitch Diameter,Root Diameter,Working Pitch Diameter
            'Of Rack and Pinion for Rectangular and Circular rack
            '-----------------------------------------Start----------------------------------
            'Tip Diameter
            Select Case sRackTypeFlag
                ' The tip formulas read the ProductCenterDistanceOut that GetFinalCorrection just
                ' set; each branch reassigns it at its end.
                Case RackType.RectangularRack
                    TipDiameterPinionOut = 2 * ProductCenterDistanceOut - PitchDiameterRackOut + (2 * (1 - UnitCorrectionRackOut) * ModuleOut)
                    ' The pinion tip diameter that remains is the pitch diameter + 2(1 − rack
                    ' correction)m: d = 40, x2 = 0, m = 2 give 44 mm. The root diameter below is d
                    ' − 2(1.25 − x1)m, 40 − 5 = 35 mm for x1 = 0.
                    TipDiameterPinionOut = PitchDiameterPinionOut + (2 * (1 - UnitCorrectionRackOut) * ModuleOut)
                    'Working Pitch Diameter
                    WorkingPitchDiameterPinionOut = (PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI) / Cos(OperatingPressureAngleOut / 180 * PI))
                    'Base Diameter
                    BaseDiameterPinionOut = (PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI))
                    'Root Diameter
                    RootDiameterPinionOut = (PitchDiameterPinionOut - (2 * ((1.25) - UnitCorrectionPinionOut) * ModuleOut))

                    'Length of Contact is calculated from rack data and sends to calculation module.
                    LengthOfContact = (((TipDiameterPinionOut / 2) ^ 2 - (BaseDiameterPinionOut / 2) ^ 2) ^ 0.5 - (PitchDiameterPinionOut / 2) * _
                               Sin(OperatingPressureAngleOut / 180 * PI) + AddendumOut / Sin(OperatingPressureAngleOut / 180 * PI))

                    ' The straight-rack length of contact above adds the pinion's sqrt(ra² − rb²)
                    ' − r sin αwt to the rack's addendum / sin αwt; for d = 40, da = 44, 20° and m
                    ' = 2 it is 11.44 − 6.84 + 5.85 = 10.45 mm, a contact ratio of 10.45 / 5.904 =
                    ' 1.77.
                    ProductCenterDistanceOut = CenterDistanceCal + (ModuleOut * (UnitCorrectionPinionOut + UnitCorrectionRackOut))

                Case RackType.CircularRackExternal
                    ' External case: each tip diameter is 2a′ − the mate's pitch diameter + 2(1 −
                    ' mate's correction)m, so tip clearance follows the corrected center distance
                    ' a′; a′ = 80, d2 = 120, x2 = 0, m = 2 give da1 = 44.
                    TipDiameterPinionOut = 2 * ProductCenterDistanceOut - PitchDiameterRackOut + (2 * (1 - UnitCorrectionRackOut) * ModuleOut)
                    'Working Pitch Diameter
                    WorkingPitchDiameterPinionOut = PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI) / Cos(OperatingPressureAngleOut / 180 * PI)
                    'Base Diameter
                    BaseDiameterPinionOut = (PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI))
                    'Root Diameter
                    RootDiameterPinionOut = (PitchDiameterPinionOut - (2 * ((1.25) - UnitCorrectionPinionOut) * ModuleOut))

                    'Rack Dimensions 
                    'Tip Diameter
                    TipDiameterRackOut = 2 * ProductCenterDistanceOut - PitchDiameterPinionOut + (2 * (1 - UnitCorrectionPinionOut) * ModuleOut)
                    'Working Pitch Diameter
                    WorkingPitchDiameterRackOut = PitchDiameterRackOut * Cos(sPressureAngleIn / 180 * PI) / Cos(OperatingPressureAngleOut / 180 * PI)
                    'Base Diameter
                    BaseDiameterRackOut = PitchDiameterRackOut * Cos(sPressureAngleIn / 180 * PI)
                    'Root Diameter
                    RootDiameterRackOut = (PitchDiameterRackOut - (2 * (1.25 - UnitCorrectionRackOut) * ModuleOut))

                    'Length of Contact is calculated from rack data and sends to calculation module.
                    LengthOfContact = (((TipDiameterPinionOut / 2) ^ 2 - (BaseDiameterPinionOut / 2) ^ 2) ^ 0.5 + _
                                                       ((TipDiameterRackOut / 2) ^ 2 - (BaseDiameterRackOut / 2) ^ 2) ^ 0.5 - _
                                                       ProductCenterDistanceOut * Sin(OperatingPressureAngleOut / 180 * PI))
                    ' The external length of contact sums both gears' sqrt(ra² − rb²) and
                    ' subtracts a′ sin αwt, all from values formed above with the a′ set by
                    ' GetFinalCorrection.
                    ProductCenterDistanceOut = CenterDistanceCal + (ModuleOut * (UnitCorrectionPinionOut + UnitCorrectionRackOut))

                Case RackType.CircularRackInternal
                    'Pinion Dimensions

                    TipDiameterPinionOut = PitchDiameterRackOut - (2 * ProductCenterDistanceOut) + 2 * (1 - UnitCorrectionRackOut) * ModuleOut

                    ' The pinion tip diameter that remains is d1 + 2(1 − rack correction)m.
                    TipDiameterPinionOut = PitchDiameterPinionOut + (2 * (1 - UnitCorrectionRackOut) * ModuleOut)
                    'Working Pitch Diameter
                    WorkingPitchDiameterPinionOut = PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI) / Cos(OperatingPressureAngleOut / 180 * PI)
                    'Base Diameter
                    BaseDiameterPinionOut = (PitchDiameterPinionOut * Cos(sPressureAngleIn / 180 * PI))
                    'Root Diameter
                    RootDiameterPinionOut = (PitchDiameterPinionOut - (2 * ((1.25) - UnitCorrectionPinionOut) * ModuleOut))

                    'Rack Dimensions
                    'Tip Diameter
                    TipDiameterRackOut = 2 * ProductCenterDistanceOut + PitchDiameterPinionOut - 2 * ModuleOut + (2 * (UnitCorrectionPinionOut) * ModuleOut)

                    ' The rack tip that remains lies inside the pitch circle at d2 − 2m + 2 x1 m,
                    ' and its root lies outside at d2 + 2(1.25 + x1)m; for d2 = 120, m = 2, x1 = 0
                    ' they are 116 and 125 mm.
                    TipDiameterRackOut = PitchDiameterRackOut - (2 * ModuleOut) + (2 * (UnitCorrectionPinionOut) * ModuleOut)
                    'Working Pitch Diameter
                    WorkingPitchDiameterRackOut = PitchDiameterRackOut * Cos(sPressureAngleIn / 180 * PI) / Cos(OperatingPressureAngleOut / 180 * PI)
                    'Base Diameter
                    BaseDiameterRackOut = PitchDiameterRackOut * Cos(sPressureAngleIn / 180 * PI)
                    'Root Diameter
                    RootDiameterRackOut = PitchDiameterRackOut + (2 * (1.25 + UnitCorrectionPinionOut) * ModuleOut)

                    'Length of Contact is calculated from rack data and sends to calculation module.
                    LengthOfContact = (Abs((TipDiameterPinionOut / 2) ^ 2 - (BaseDiameterPinionOut / 2) ^ 2)) ^ 0.5 - (Abs((BaseDiameterRackOut / 2) ^ 2 - (TipDiameterRackOut / 2) ^ 2)) ^ 0.5 + (ProductCenterDistanceOut * Sin(OperatingPressureAngleOut / 180 * PI))

                    ' Abs in the length of contact above keeps both square roots real whichever of
                    ' tip and base diameter is larger. The distance here uses x2 − x1, and this is
                    ' the value the strength routines read afterwards.
                    ProductCenterDistanceOut = CenterDistanceCal + (ModuleOut * (UnitCorrectionRackOut - UnitCorrectionPinionOut))
            End Select


            'Purpose: Contact Ratio Calculations
            ContactRatioOut = LengthOfContact / BaseCircularPitchOut

            ' Allowed contact ratios are 1.4 to 3 for straight and internal racks and 1.4 to 2.5
            ' for external ones: 1.77 passes all three, while 2.6 fails only the external case.
            Select Case cRackType
                Case RackType.RectangularRack
                    If ContactRatioOut < 1.4 Or ContactRatioOut > 3 Then
                        FailureString = FailureString & CStr(DesignFailure.The_Contact_Ratio_does_not_lie_within_recommended_operational_limit) & "##"
                        StrengthValidationOut = False
                        IsGeometryCorrect = False
                    End If

                Case RackType.CircularRackExternal
                    If ContactRatioOut < 1.4 Or ContactRatioOut > 2.5 Then
                        FailureString = FailureString & CStr(DesignFailure.The_Contact_Ratio_does_not_lie_within_recommended_operational_limit) & "##"
                        StrengthValidationOut = False
                        IsGeometryCorrect = False
                    End If

                Case RackType.CircularRackInternal
                    If ContactRatioOut < 1.4 Or ContactRatioOut > 3 Then
                        FailureString = FailureString & CStr(DesignFailure.The_Contact_Ratio_does_not_lie_within_recommended_operational_limit) & "##"
                        StrengthValidationOut = False
                        IsGeometryCorrect = False
                    End If

            End Select

            'Tooth Thickness at Pitch Circle
            inv_Alpha_n = (Tan(PressureAngleCal * (PI / 180)) - (PressureAngleCal * (PI / 180)))
            'Pinion
            ToothThicknessPinionOut = BaseDiameterPinionOut * (CircularPitchPinionOut / 2 / PitchDiameterPinionOut + inv_Alpha_n)

            ' Pinion thickness db (p / 2d + inv α): for d = 40, 20°, m = 2 it is 37.59 × (0.0785 +
            ' 0.0149) = 3.51 mm. A straight rack uses p/2 + 2 hf tan α = 3.14 + 1.82 = 4.96 mm;
            ' circular racks use the pinion formula with their own diameters.
            If (cRackType = RackType.RectangularRack) Then
                'Rack 
                ToothThicknessRackOut = CircularPitchPinionOut / 2 + 2 * DedendumOut * Tan(PressureAngleCal / 180 * PI)
            Else
                'Rack 
                ToothThicknessRackOut = (BaseDiameterRackOut) * (CircularPitchPinionOut / 2 / PitchDiameterRackOut + inv_Alpha_n)
            End If
            '------------------------------------------------------------------------------------------------------------------------
            'Maximum permitted root fillet radius (corresponding to Point S in Figure Relationship Between Root Fillet Radius and Tooth Thickness at Pitch Circle)
            MaxCalRootRadius = (BaseCircularPitchOut - ToothThicknessPinionOut) / 2
            'Root Fillet pinion

            If sRootFilletPinionIn < (0.25 * ModuleOut) Then '0.25 module is LB minimum
                ' MaxCalRootRadius above is (pb − s1)/2, 1.20 mm in the running example. Root
                ' fillet radii are then clamped to 0.25–0.4 modules: at module 2 an input of 1 mm
                ' becomes 0.8 mm and 0.2 mm becomes 0.5 mm.
                RootFilletPinionOut = 0.25 * ModuleOut
            ElseIf sRootFilletPinionIn > (0.4 * ModuleOut) Then
                RootFilletPinionOut = 0.4 * ModuleOut
            Else
                RootFilletPinionOut = sRootFilletPinionIn
            End If

            'Root Fillet Rack
            If sRootFilletRackIn < (0.25 * ModuleOut) Then
                RootFilletRackOut = 0.25 * ModuleOut
            ElseIf sRootFilletRackIn > (0.4 * ModuleOut) Then
                RootFilletRackOut = 0.4 * ModuleOut
            Else
                RootFilletRackOut = sRootFilletRackIn
            End If

            'Dynamics
            '-----------------------------------------Start----------------------------------
            'Efficiency,Tangential Force
            Select Case cRackType
                ' Straight rack: pinion torque is Ft × pitch radius in metres / efficiency, pinion
                ' speed in rpm is linear speed / radius / (2π/60). Ft = 1000, d = 40 mm and η =
                ' 0.95 give 21.05; a speed of 0.5 over 0.02 m gives 238.7 rpm. Rack torque and
                ' speed stay 0 for this type.
                Case RackType.RectangularRack

                    'Pinion Torque Calculations
                    TorquePinionOut = sTangentialForceRackIn * (PitchDiameterPinionOut / 1000 / 2) / sEfficiencyIn

                    'Pinion Speed Calculations
                    SpeedPinionOut = sLinearSpeedRackIn / (PitchDiameterPinionOut / 1000 / 2) / (2 * PI / 60)

                    'Circumferential Velocity
                    CircumferentialVelocityOut = sLinearSpeedRackIn


                ' Circular racks: rack torque from Ft at the rack pitch radius, rack speed from
                ' the sector angle and the cycle time, then pinion torque and speed through the
                ' ratio and efficiency; the circumferential velocity is the rack pitch radius ×
                ' its angular speed.
                Case RackType.CircularRackExternal, RackType.CircularRackInternal
                    'Rack Torque and Speed Calculations
                    TorqueRackOut = sTangentialForceRackIn * (PitchDiameterRackOut / 1000 / 2)
                    ' The sector is covered in half the cycle: a 90° sector and a 6 s cycle give
                    ' 360/90 × 3 / 60 = 0.2 minutes per revolution, so 5 rpm. A zero cycle time
                    ' gives an infinite speed, which GetOutputsAll reports as 0.
                    SpeedRackOut = 1 / ((360 / RackSectorAngleRackOut * (sCycleTimeIn / 2) / 60))

                    'Torque Calculation
                    TorquePinionOut = TorqueRackOut / GearRatioOut / sEfficiencyIn

                    'Speed Calculation 
                    SpeedPinionOut = SpeedRackOut * GearRatioOut

                    'Circumferential Velocity
                    CircumferentialVelocityOut = (PitchDiameterRackOut / 1000 / 2) * (SpeedRackOut * (2 * PI / 60))

            End Select

            ' Power in kW when torque is in N·m: T × ω / 1000. RevolutionsPinionOut below is rack
            ' teeth over pinion teeth, 16 / 20 = 0.8.
            DesignPowerOut = TorquePinionOut * (SpeedPinionOut * (2 * PI / 60)) / 1000 ' W/KW

            'Revolution Of PINION
            RevolutionsPinionOut = (NoOfTeethRackOut / NoOfTeethPinionOut)


            'Forces 
            TangentialForceOut = TorquePinionOut / (PitchDiameterPinionOut / 1000 / 2)
            ' TangentialForceOut above is recomputed from pinion torque, so it equals the input
            ' force divided by the efficiency: 1000 N at η = 0.95 comes back as 1052.6 N (for
            ' circular racks when z2 = u z1). Radial and normal forces follow from the operating
            ' pressure angle: at 20° they are 0.364 and 1.064 times the tangential force.
            RadialForceOut = TangentialForceOut * Tan(OperatingPressureAngleOut / 180 * PI)
            NormalForceOut = TangentialForceOut / Cos(OperatingPressureAngleOut / 180 * PI)
        End If

    End Sub

    ''' <summary>
    ''' Sets the operating pressure angle, the pinion and rack profile shifts and the corrected
    ''' center distance. The angle follows from cos αwt = a / a′ × cos α, with a = CenterDistanceCal
    ''' and a′ the distance passed in; equal distances keep αwt = α. In Standard mode the total
    ''' shift comes from the involute difference, is clamped to ±1 and split between pinion and
    ''' rack; in User mode the given shifts are used. GetCalculatedParameters calls it before any
    ''' diameter is formed because every later formula reads these values.
    ''' </summary>
    Private Sub GetFinalCorrection(ByVal pRackType As RackType, ByVal pUnitCorrectionIn As RackUnitCorrection, ByVal pDesiredCenterDistanceIn As Double, ByVal pUnitCorrectionPinionIn As Double, ByVal pUnitCorrectionRackIn As Double, ByVal pPressureAngleIn As Double)

        'Final Unit Correction And Center Distance Calculations
        '-----------------------------------------Start----------------------------------
        'Operating Pressure Angle,Inverse Operating Pressure Angle ,Inverse PressureAngle
        OperatingPressureAngleOut = (Acos(CenterDistanceCal / pDesiredCenterDistanceIn * (Cos(pPressureAngleIn / 180 * PI))) / PI * 180)
        ' Acos returns NaN when a / a′ × cos α exceeds 1, that is when a′ is shorter than a cos α;
        ' the NaN spreads into later outputs, which GetOutputsAll reports as 0.
        If pUnitCorrectionIn = RackUnitCorrection.User Then
            UnitCorrectionPinionOut = pUnitCorrectionPinionIn
            UnitCorrectionRackOut = pUnitCorrectionRackIn
            ' The total shift is the sum for external and straight racks and rack minus pinion for
            ' internal ones.
            If (pRackType = RackType.CircularRackExternal) Or (pRackType = RackType.RectangularRack) Then
                TotalUnitCorrectionOut = UnitCorrectionPinionOut + UnitCorrectionRackOut
            ElseIf pRackType = RackType.CircularRackInternal Then
                TotalUnitCorrectionOut = UnitCorrectionRackOut - UnitCorrectionPinionOut
            End If
        ElseIf pUnitCorrectionIn = RackUnitCorrection.Standard Then
            'Inverse Angle Calculations
            InvOperatingPressureAngleCal = (Tan(OperatingPressureAngleOut / 180 * PI) - (OperatingPressureAngleOut / 180 * PI))
            InvPressureAngleCal = (Tan(pPressureAngleIn / 180 * PI) - (pPressureAngleIn / 180 * PI))

            If (pRackType = RackType.CircularRackExternal) Or (pRackType = RackType.RectangularRack) Then
                ' Σx = (inv αwt − inv α)(z1 + z2) / (2 tan α). With a = 80, a′ = 81, α = 20° and
                ' z1 + z2 = 80: αwt ≈ 21.85°, the involute difference ≈ 0.00475 and Σx ≈ 0.52.
                TotalUnitCorrectionOut = ((InvOperatingPressureAngleCal - InvPressureAngleCal) * _
                                                            (NoOfTeethPinionOut + EffectiveNoOfTeethRackCal) / Tan(pPressureAngleIn / 180 * PI)) / 2
            ElseIf pRackType = RackType.CircularRackInternal Then
                TotalUnitCorrectionOut = ((InvOperatingPressureAngleCal - InvPressureAngleCal) * _
                                     (EffectiveNoOfTeethRackCal - NoOfTeethPinionOut) / Tan(pPressureAngleIn / 180 * PI)) / 2
            End If
            'TotalUnitCorrection Should not exceed -1, +1
            If TotalUnitCorrectionOut > 1 Then
                ' The clamp keeps the total between −1 and 1, so when the gap between a and a′
                ' needs more shift, the corrected distance falls short of a′.
                TotalUnitCorrectionOut = 1
            End If
            If TotalUnitCorrectionOut < -1 Then
                TotalUnitCorrectionOut = -1
            End If
            'Pinion Unit Correction
            If (pRackType = RackType.CircularRackExternal) Or (pRackType = RackType.RectangularRack) Then
                ' Pinion share Σx/(u + 1) + (u − 1)/(u + 1 + 0.4 z2), the rack gets the rest: Σx =
                ' 0.52, u = 3, z2 = 60 give x1 = 0.13 + 2/28 = 0.20 and x2 = 0.32.
                UnitCorrectionPinionOut = ((TotalUnitCorrectionOut) / (GearRatioOut + 1) + (GearRatioOut - 1) / (GearRatioOut + 1 + (0.4 * EffectiveNoOfTeethRackCal)))
                'Rack Unit Correction
                UnitCorrectionRackOut = ((TotalUnitCorrectionOut) - UnitCorrectionPinionOut)

            ElseIf pRackType = RackType.CircularRackInternal Then
                ' The internal split divides by u − 1 in the first term and gives the rack Σx +
                ' x1.
                UnitCorrectionPinionOut = TotalUnitCorrectionOut / (GearRatioOut - 1) + (GearRatioOut - 1) / (GearRatioOut + 1 + (0.4 * EffectiveNoOfTeethRackCal))
                'Rack Unit Correction
                UnitCorrectionRackOut = (TotalUnitCorrectionOut) + UnitCorrectionPinionOut
            End If
        End If
        ' a′ = a + m(x1 + x2): 80 + 2 × 0.52 = 81.04 in the example above.
        ProductCenterDistanceOut = CenterDistanceCal + (ModuleOut * (UnitCorrectionPinionOut + UnitCorrectionRackOut))

    End Sub

    ''' <summary>
    ''' Fixes the number of rack teeth in mesh and the rack's extent. From a travel it counts the
    ''' pitches covered plus one; from a given count it returns the sector angle (circular) or the
    ''' length (straight). It divides by the circular pitch and the full-circle count, so the
    ''' geometry routine sets both first; it flags sector angles outside (0, 360] and fewer than
    ''' three rack teeth.
    ''' </summary>
    Private Sub RackSpanCalculation(ByVal TypeOfRackIn As RackType, ByVal RackSpanCalculationIn As Double _
                            , ByVal NoOfTeethRackIn As Double, Optional ByVal AngularRackTravelRackIn As Double = 0 _
                            , Optional ByVal LinearRackTravelRackIn As Double = 0)


        ' The mode arrives as a Double and is matched against the SpanCalculation values.
        Select Case RackSpanCalculationIn

            Case SpanCalculation.FindNoOfTeethOnRack

                Select Case TypeOfRackIn
                    Case RackType.RectangularRack
                        ' Travel 100 mm at pitch 6.283 gives Int(15.9) + 1 = 16 teeth and a rack
                        ' length of 100.5 mm.
                        NoOfTeethRackOut = CInt(Int(LinearRackTravelRackIn / CircularPitchPinionOut) + 1)
                        RectangularRackLengthRackOut = CircularPitchPinionOut * NoOfTeethRackOut

                    Case RackType.CircularRackExternal, RackType.CircularRackInternal
                        ' Angular travel 90° on a 60-tooth circle gives Int(15) + 1 = 16 teeth and
                        ' a sector of 96°. The count is capped at the full circle, so a travel of
                        ' 360° or more yields exactly 360°.
                        NoOfTeethRackOut = CInt(Int((EffectiveNoOfTeethRackCal * AngularRackTravelRackIn / 360)) + 1)
                        If NoOfTeethRackOut > EffectiveNoOfTeethRackCal Then
                            NoOfTeethRackOut = CInt(EffectiveNoOfTeethRackCal)
                        End If
                        RackSectorAngleRackOut = (NoOfTeethRackOut / EffectiveNoOfTeethRackCal) * 360
                        If RackSectorAngleRackOut <= 0 Or RackSectorAngleRackOut > 360 Then
                            FailureString = FailureString & CStr(DesignFailure.Rack_Sector_Angle_should_be_within_0_to_360_Degree_Change_Rack_inputs) & "##"
                            StrengthValidationOut = False
                            IsGeometryCorrect = False
                        End If

                End Select

            Case SpanCalculation.FindAngularRackTravel

                'Rack Sector Angle
                NoOfTeethRackOut = CInt(NoOfTeethRackIn)
                ' A given count sets the sector directly; more teeth than the full circle push it
                ' past 360 and fail.
                RackSectorAngleRackOut = (NoOfTeethRackOut / EffectiveNoOfTeethRackCal) * 360
                If RackSectorAngleRackOut <= 0 Or RackSectorAngleRackOut > 360 Then
                    FailureString = FailureString & CStr(DesignFailure.Rack_Sector_Angle_should_be_within_0_to_360_Degree_Change_Rack_inputs) & "##"
                    StrengthValidationOut = False
                    IsGeometryCorrect = False
                End If

            Case SpanCalculation.FindLinearRackTravel

                NoOfTeethRackOut = CInt(NoOfTeethRackIn)
                ' A given count on a straight rack gives its length as pitch × teeth; no sector
                ' angle is set.
                RectangularRackLengthRackOut = CircularPitchPinionOut * NoOfTeethRackOut

        End Select

        ' Applies to every mode, including a travel shorter than two pitches, which yields fewer
        ' than three teeth.
        If NoOfTeethRackOut < 3 Then
            FailureString = FailureString & CStr(DesignFailure.Number_of_Teeth_on_Rack_is_not_enough_for_Continuous_Contact_Change_Rack_inputs) & "##"
            StrengthValidationOut = False
            IsGeometryCorrect = False
        End If

    End Sub

    ''' <summary>
    ''' Rates pitting and bending for pinion and rack and returns True only when both flags are 1.
    ''' It copies velocity and the operating pressure angle into the fields the factor routines
    ''' read, then runs the contact routine before the bending one, because bending reuses KV,
    ''' KH_beta, KH_alpha, SAlpha and the pitch deviations computed there.
    ''' </summary>
    Private Function GetStrengthValidation() As Boolean

        'Purpose: Calculates contact stress and bending stresses for pinion and rack
        'And compare with allowable respective stresses for the chosen material.
        '-----------------------------------------Start----------------------------------
        v = CircumferentialVelocityOut
        ' Cal_ConRatioFactor_Zsigma and Cal_ZoneFactor_ZH read Alpha_wt; this copy keeps it equal
        ' to OperatingPressureAngleOut for this run.
        Alpha_wt = OperatingPressureAngleOut  'Operating pressure angle needs to be calculated

        '########################################################
        '   Calculation Of Contact Stress and Allowable Stress '
        '########################################################

        For_ContactStress()

        '######################################################
        '   Calculation Of Bending Stress and Allowable Stress '
        '######################################################

        For_BendingStress()

        ' Either flag at 0 makes the design fail strength even though geometry passed.
        If Flag_Pitting = 1 And Flag_Bend = 1 Then
            GetStrengthValidation = True
        Else
            GetStrengthValidation = False
        End If

    End Function

    ''' <summary>
    ''' Computes the contact-stress factors in a fixed order and rates pitting. Zsigma supplies
    ''' SAlpha for C_Gama; C_Gama feeds KV, whose ISO-style branch also fills the pitch deviations
    ''' and run-in allowance; KH_beta needs KV and C_Gama; KH_alpha needs all of these. The ANSI
    ''' branch then rates with AGMA-style factors, the others with the ISO-style product of factors,
    ''' and Flag_Pitting is set from both safety factors.
    ''' </summary>
    Private Sub For_ContactStress()
        ' For Contact Stress     
        '##########################################
        '   Lubricant Factor
        '##########################################

        Call Cal_LubricantFactor_ZL()

        '##########################################
        '   Life Factor For Life 10^5 or 10^7 '
        '##########################################

        Call Cal_LifeFactor_ZNT()

        '#####################################################
        '   Contact Ratio Factor
        '#####################################################

        Call Cal_ConRatioFactor_Zsigma()


        SAlpha_n = SAlpha

        'Pinion and Rack contact stress factor

        C_Gama = Cal_C_Gama()

        '################################################################
        '    Calculate Pinion And Rack Dynamic Factor (KV)
        '    1-ANSI 2-ISO 3-DIN 
        '#################################################################

        Call Cal_DynamicFactor_KV()

        '#####################################################
        '   Calculate Pinion And Rack Velocity Factor
        '   1-ANSI  2-ISO  3-DIN 
        '   Type A
        '#####################################################

        Call Cal_VelocityFactor_ZV()

        '#####################################################
        '   Calculate Pinion And Rack Face Load Factor (KHbeta)
        '   1-ANSI   2-DIN 3974  3-ISO
        '#####################################################

        Call Cal_FaceLoadFactor_KHbeta()

        '#####################################################
        '   Calculate Pinion And Rack Elasticity Factor ()
        '   1-ANSI   2-DIN 3974  3-ISO
        '#####################################################

        Call Cal_ElasticityFactor_ZE()

        '#####################################################
        '   Calculate Pinion And Rack Loading Factor KHalpha
        '   1-ANSI   2-DIN 3974  3-ISO
        '#####################################################

        Call Cal_FaceLoadFactor_KHalpha()

        '##########################################
        '   Calculate Pinion And Rack Zone Factor ZH
        '   1-ANSI   2-DIN 3974  3-ISO
        '   Type A
        '##########################################

        Call Cal_ZoneFactor_ZH()

        ' Helix factor 1 for straight teeth.
        Z_beta = 1

        '##########################################
        '   Calculate Pinion And Rack Hardening Factor ZW
        '   1-ANSI   2-DIN 3974  3-ISO
        '   Type A
        '##########################################

        Call Cal_HardeningFactor_ZW()

        'Correction: Single Stage Gear Unit
        ZS1 = 1
        ' Size and roughness factors are taken as 1 for both gears.
        ZS2 = 1
        ZR1 = 1
        ZR2 = 1

        If (cStdchoosen = Standards.ANSI) Then

            'Indexing Quality Factor for ANSI Standard (Pitting Fatigue Strength Calculations)
            Y_theta = 1.0        ' Y_theta means "Considered as 1"

            'Load Sharing Factor for ANSI Standard (AGMA 908-B89, Pg.no. 57)
            Y_Z = 1.0      'Y_Z means "Considered as 1"

            K_o = KA

            K_s1 = 1
            K_s2 = 1

            ' Geometry factor I = sin αwt cos αwt / 2 × u/(u + 1): at 20° and u = 3 it is 0.1607 ×
            ' 0.75 = 0.1205.
            Z_Geo = (System.Math.Sin(OperatingPressureAngleOut * (PI / 180)) * Cos(OperatingPressureAngleOut * (PI / 180))) / 2 * (GearRatioOut / (GearRatioOut + 1))

            ' These replace the material life factors for the ANSI pitting rating only;
            ' For_BendingStress recomputes ZNT afterwards, so the reported contact life factors
            ' come from the materials.
            ZNT1 = 0.83
            ZNT2 = 0.83
        End If


        '#######################################
        '   Calculate Pinion Allowable Pitting & Bending Stress
        '######################################################

        If (cStdchoosen = Standards.ANSI) Then
            ' In this branch sigma_HP holds the computed contact stress ZE sqrt(Ft Ko Kv Ks KHβ ZR
            ' / (dw1 b I)), and the safety factor is the limit over that stress times ZNT ZW. The
            ' rack side uses its own face width with the pinion's dw1.
            sigma_HP1 = ZE * (cTangentialForce * K_o * KV * K_s1 * KH_beta * ZR1 / (d_w1 * FaceWidthPinionOut * Z_Geo)) ^ 0.5  '(AGMA)
            FS_PinPit = (Sigma_Hlim1 / sigma_HP1) * ((ZNT1 * ZW1) / (Y_theta * Y_Z))
            sigma_HP2 = ZE * (cTangentialForce * K_o * KV * K_s2 * KH_beta * ZR2 / (d_w1 * FaceWidthRackOut * Z_Geo)) ^ 0.5 ' (AGMA)
            FS_gearPit = (Sigma_Hlim2 / sigma_HP2) * ((ZNT2 * ZW2) / (Y_theta * Y_Z))

            ' Both sides have to reach 1; each side below 1 adds its own code.
            If FS_PinPit >= 1 And FS_gearPit >= 1 Then
                Flag_Pitting = 1
            Else
                Flag_Pitting = 0
                If FS_PinPit < 1 Then
                    FailureNumber = DesignFailure.Strength_Pinion_PittingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
                If FS_gearPit < 1 Then
                    FailureNumber = DesignFailure.Strength_Rack_PittingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
                Exit Sub
            End If


        ElseIf cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or _
        cStdchoosen = Standards.JIS Then
            ' Nominal contact stress ZH ZE Zε Zβ sqrt(Ft (u + 1) / (b d1 u)), raised by sqrt(KA KV
            ' KHβ KHα). The permissible stress multiplies the limit by the life, lubricant,
            ' roughness, size, velocity and hardening factors, and the safety factor is
            ' permissible over actual.
            Sigma_HO1 = ZH * ZE * Z_sigma * Z_beta * (cTangentialForce * (GearRatioOut + 1) / (FaceWidthPinionOut * PitchDiameterPinionOut * GearRatioOut)) ^ 0.5  '(DIN)
            Sigma_H1 = Sigma_HO1 * (KA * KV * KH_beta * KH_alpha) ^ 0.5  '(DIN)
            sigma_HP1 = Sigma_Hlim1 * ZNT1 * Zlub1 * ZR1 * ZS1 * zv1 * ZW1 '(DIN)
            FS_PinPit = sigma_HP1 / Sigma_H1
            ' The rack side uses the rack face width but the pinion pitch diameter and the same
            ' load factors.
            Sigma_HO2 = ZH * ZE * Z_sigma * Z_beta * (cTangentialForce * (GearRatioOut + 1) / (FaceWidthRackOut * PitchDiameterPinionOut * GearRatioOut)) ^ 0.5  '(DIN)
            Sigma_H2 = Sigma_HO2 * (KA * KV * KH_beta * KH_alpha) ^ 0.5  '(DIN)
            sigma_HP2 = Sigma_Hlim2 * ZNT2 * Zlub2 * ZR2 * ZS2 * zv2 * ZW2  '(DIN)
            FS_gearPit = sigma_HP2 / Sigma_H2

            ' Both safety factors have to reach 1; each one below 1 adds its own code.
            If FS_PinPit >= 1 And FS_gearPit >= 1 Then
                Flag_Pitting = 1
            Else
                Flag_Pitting = 0
                If FS_PinPit < 1 Then
                    FailureNumber = DesignFailure.Strength_Pinion_PittingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
                If FS_gearPit < 1 Then
                    FailureNumber = DesignFailure.Strength_Rack_PittingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Rates tooth-root bending for pinion and rack. It reuses the load factors from
    ''' For_ContactStress, computes the form, contact ratio, helix, stress correction, face load and
    ''' notch factors, then applies either the AGMA-style formula with a fixed geometry factor J
    ''' (ANSI) or the ISO-style product (other standards) and sets Flag_Bend.
    ''' </summary>
    Private Sub For_BendingStress()

        ' Called again so YNT starts from the material life factors, replacing the 0.83 the ANSI
        ' contact branch set.
        Call Cal_LifeFactor_ZNT()


        ' Bending life factors start equal to the contact life factors; ANSI replaces them with
        ' 0.83 below.
        YNT_1 = ZNT1              '1-ANSI
        YNT_2 = ZNT2

        '#######################################
        '   1. Calculate Pinion And Rack form factor
        '   For Pinion And Rack
        '#######################################

        Call Cal_FormFactor_YFa()

        '#######################################
        '   2. Calculate Pinion And Rack contact ratio factor
        '######################################################

        Call Cal_ContRatioFactro_Ysigma()

        '###############################################################
        '   3. Calculate Pinion And Rack Helix angle factor
        '###############################################################

        Call Cal_HelixAngFactor_Ybeta()

        '###############################################################
        '   4. Calculate Pinion And Rack Stress correction factor
        '###############################################################

        Call Cal_StressCorrFactor_YSa()

        '###############################################################
        '   5. Calculate Pinion And Rack Load Faactor-Face Load Factor
        '###############################################################

        Call Cal_FaceLoadFactor_KFbeta()

        'assume
        KF_alpha = KH_alpha

        '###############################################################
        '   7. Calculate Pinion And Rack Notch Sensitivity Factor
        '###############################################################

        Call Cal_NotchSensitivityFactor_Ydelta()

        '#######################################
        '   6. Pinion And Rack size factor
        '#######################################
        YX1 = 1 '1-ANSI   2-DIN 3974
        ' Size factors for bending are 1 for both gears, as is the roughness factor YR.
        YX2 = 1

        YR = 1

        '###########################################
        '---Note For ANSI Standrad----
        'Dynamic factor,Rim thickness factor,Load sharing factor
        'and Gearcutter tip radius factor are not considered 
        '##########################################
        If (cStdchoosen = Standards.ANSI) Then
            'Indexing Quality Factor for ANSI Standard (Bending Stress Calculations)

            Y_theta = 1                       ' Y_theta means "Considered as 1"

            'Load Sharing Factor for ANSI Standard
            Y_Z = 1                           ' Y_Z means "Considered as 1"

            ' Overload factor Ko equals KA; rim factor KB and size factors Ks are 1.
            K_o = KA

            K_B = 1
            K_s1 = 1
            K_s2 = 1

            ' J is fixed at 0.25 for both gears rather than taken from Cal_FormFactor_YFa.
            Y_J = 0.25

            YNT_1 = 0.83
            YNT_2 = 0.83
        End If

        If cStdchoosen = Standards.ANSI Then
            '#################################
            '   Calculate Pinion Allowable Bending Stress '
            '#################################

            Sigma_FP1 = cTangentialForce * K_o * KV * K_s1 * KF_beta * K_B _
                                / (Y_J * FaceWidthPinionOut * ModuleOut)  '(AGMA)
            ' ANSI bending stress Ft Ko Kv Ks KFβ KB / (J b m): Ft 1000, Ko 1, Kv 1.13, KFβ 1.2, b
            ' 32 and m 2 give 1356 / 16 = 84.8. Safety is the limit over that stress times YNT /
            ' (Yθ YZ).
            FS_Pinbend = Sigma_Flim1 / Sigma_FP1 * (YNT_1 / (Y_theta * Y_Z))
            '#################################################################
            '   Calculate Rack Allowable Bending Stress 

            Sigma_FP2 = cTangentialForce * K_o * KV * K_s2 * KF_beta * K_B _
                                / (Y_J * FaceWidthRackOut * ModuleOut)  '(AGMA)
            FS_Gearbend = Sigma_Flim2 / Sigma_FP2 * (YNT_2 / (Y_theta * Y_Z))
            ' Both sides have to reach 1; each side below 1 adds its own code.
            If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                Flag_Bend = 1
            Else
                Flag_Bend = 0
                If FS_Pinbend < 1 Then
                    FailureNumber = DesignFailure.Strength_Pinion_BendingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
                If FS_Gearbend < 1 Then
                    FailureNumber = DesignFailure.Strength_Rack_BendingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                    Exit Sub
                End If
            End If

        ElseIf cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or cStdchoosen = Standards.JIS Then
            '#######################################
            '   Calculate Pinion Allowable Bending Stress '
            '   1-ANSI 2-DIN 3974 3-ISO
            '#######################################

            Sigma_FO1 = cTangentialForce * YFa1 * YSa1 * Y_sigma * Y_beta _
            / (FaceWidthPinionOut * ModuleOut)  '(DIN)
            ' σF = σF0 KA KV KFβ KFα with σF0 = Ft YFa YSa Yε Yβ / (b m); the permissible stress
            ' is σFlim YNT Yδ YR YX and the safety factor is their ratio.
            Sigma_F1 = Sigma_FO1 * KA * KV * KF_beta * KF_alpha '(DIN)
            Sigma_FP1 = Sigma_Flim1 * YNT_1 * Ydelta_1 * YR * YX1
            FS_Pinbend = Sigma_FP1 / Sigma_F1

            '###
            Sigma_FO2 = cTangentialForce * YFa2 * YSa2 * Y_sigma * Y_beta _
            / (FaceWidthRackOut * ModuleOut)  '(DIN)
            Sigma_F2 = Sigma_FO2 * KA * KV * KF_beta * KF_alpha   '(DIN)
            Sigma_FP2 = Sigma_Flim2 * YNT_2 * Ydelta_2 * YR * YX2  '(DIN)

            FS_Gearbend = Sigma_FP2 / Sigma_F2

            ' Both safety factors have to reach 1; each one below 1 adds its own code.
            If FS_Pinbend >= 1 And FS_Gearbend >= 1 Then
                Flag_Bend = 1
            Else
                Flag_Bend = 0
                If FS_Pinbend < 1 Then
                    FailureNumber = DesignFailure.Strength_Pinion_BendingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
                If FS_Gearbend < 1 Then
                    FailureNumber = DesignFailure.Strength_Rack_BendingFailure
                    FailureString = FailureString & CStr(FailureNumber) & "##"
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' Lubricant factor ZL for pinion and rack. The base value Czl is 0.83 below a contact limit of
    ''' 850, 0.91 above 1200 and linear in between, where 850 gives 0.83 and 1200 gives 0.91, so the
    ''' bands join without a step.
    ''' </summary>
    Private Sub Cal_LubricantFactor_ZL()

        '(AGMA 217.02)
        If Sigma_Hlim1 < 850 Then
            Czl1 = 0.83
        ElseIf Sigma_Hlim1 >= 850 And Sigma_Hlim1 <= 1200 Then
            Czl1 = (Sigma_Hlim1 / 4374 + 0.6357)
        ElseIf Sigma_Hlim1 > 1200 Then
            Czl1 = 0.91
        End If


        If Sigma_Hlim2 < 850 Then
            Czl2 = 0.83
        ElseIf Sigma_Hlim2 >= 850 And Sigma_Hlim2 <= 1200 Then
            Czl2 = (Sigma_Hlim2 / 4374 + 0.6357)
        ElseIf Sigma_Hlim2 > 1200 Then
            Czl2 = 0.91
        End If


        v50 = 30  '50 µm for P 1-500 cSt Lubricant (Page 195, fig 8.1/TL70

        ' With v50 at 30 the divisor is (1.2 + 80 / 30)² = 14.95, so Czl 0.83 gives 0.83 + 0.68 /
        ' 14.95 = 0.875.
        Zlub1 = Czl1 + (4 * (1 - Czl1) / ((1.2 + (80 / v50)) ^ 2))
        ' The rack uses the same formula with its own Czl.
        Zlub2 = Czl2 + (4 * (1 - Czl2) / ((1.2 + (80 / v50)) ^ 2))


    End Sub

    ''' <summary>
    ''' Life factors ZNT1 (pinion) and ZNT2 (rack) from the material group and the load cycle count
    ''' NL. Each group describes a curve: a plateau up to a first cycle count, then falling
    ''' stretches towards 0.85 at high counts, each with its own cycle and factor bounds. ID 0 gives
    ''' 1, and an ID in no group keeps the previous value.
    ''' </summary>
    Private Sub Cal_LifeFactor_ZNT()

        ' NL is fixed at 10^5 cycles, so the first, plateau branch of each group applies: 1.6 for
        ' IDs 1–18, 21–26, 30 and 27–29, 31–36, 1.3 for 41–46 and 1.1 for 19–20.
        Dim NL As Double = 10 ^ 5
        ' Xi and Xf bound a cycle stretch, Yi and Yf give the factor at its ends.
        Dim Xi, Xf, Yi, Yf As Double

        Select Case PinionMaterial             'Material Factor (For Pinion)

            Case 0          'Computed
                ZNT1 = 1

            Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
                'Mq, ME, ML
                'Note(for ML grades):
                'Raise the graph for ML up to 13% to obtain the graph for Q & E.
                If NL <= 6 * 10 ^ 5 Then
                    ZNT1 = 1.6
                ElseIf NL > 6 * 10 ^ 5 And NL <= 1 * 10 ^ 7 Then
                    ZNT1 = 1.6
                    'Straight Line Interporation
                    Xi = 6 * 10 ^ 5
                    Xf = 1 * 10 ^ 7

                    Yi = 1.6
                    Yf = 1.3

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    ' The loop compares the factor ratio (Yf − Z)/(Z − Yi) with the cycle ratio
                    ' (Xf − NL)/(NL − Xi) and lowers the factor by 0.01 on each pass while the
                    ' factor ratio is not below it.
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 7 And NL <= 1 * 10 ^ 9 Then
                    ZNT1 = 1.299
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 7
                    Xf = 1 * 10 ^ 9

                    Yi = 1.3
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.001
                    End While
                ElseIf NL > 1 * 10 ^ 9 And NL <= 1 * 10 ^ 10 Then
                    ZNT1 = 1
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 7
                    Xf = 1 * 10 ^ 9

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 10 Then
                    ZNT1 = 0.85
                End If

                'Mx, MXp, MXa
                'Note(for Mxa grades):
                'Extrapolate in graph for MX, MXp up to 1.3%(reducing) to obtain the graph for MXa.
            Case 27, 28, 29, 31, 32, 33, 34, 35, 36
                'Mxa, MXp, MX
                If NL <= 1 * 10 ^ 5 Then
                    ZNT1 = 1.6
                ElseIf NL > 1 * 10 ^ 5 And NL <= 5 * 10 ^ 7 Then
                    ZNT1 = 1.6
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 5 * 10 ^ 7

                    Yi = 1.6
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 5 * 10 ^ 7 And NL <= 1 * 10 ^ 10 Then
                    ZNT1 = 1
                    'Straight Line Interporation
                    Xi = 5 * 10 ^ 7
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While

                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT1 = 0.85
                End If

                'Seginite steels
            Case 41, 42, 43, 44, 45, 46
                If NL <= 1 * 10 ^ 5 Then
                    ZNT1 = 1.3
                ElseIf NL > 1 * 10 ^ 5 And NL <= 2 * 10 ^ 6 Then
                    ZNT1 = 1.3
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 2 * 10 ^ 6

                    Yi = 1.3
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 2 * 10 ^ 6 And NL <= 1 * 10 ^ 10 Then
                    ZNT1 = 1
                    'Straight Line Interporation
                    Xi = 2 * 10 ^ 6
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT1 = 0.85
                End If

                'Pge (unalloyed cast steels)
            Case 19, 20
                If NL <= 1 * 10 ^ 5 Then
                    ZNT1 = 1.1
                ElseIf NL > 1 * 10 ^ 5 And NL <= 2 * 10 ^ 6 Then
                    ZNT1 = 1.1
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 2 * 10 ^ 6

                    Yi = 1.1
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 2 * 10 ^ 6 And NL <= 1 * 10 ^ 10 Then
                    ZNT1 = 1
                    'Straight Line Interporation
                    Xi = 2 * 10 ^ 6
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT1) / (ZNT1 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT1) / (ZNT1 - Yi)
                        ZNT1 = ZNT1 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT1 = 0.85
                End If
            Case Else

        End Select

        'For Rack
        Select Case RackMaterial          'Material Factor (For Rack)

            ' The rack repeats the pinion's groups and curves using RackMaterial.
            Case 0          'Computed
                ZNT2 = 1
            Case 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
                'Mq, ME, ML
                'Note(for ML grades):
                'Raise the graph for ML up to 13% to obtain the graph for Q & E.
                If NL <= 6 * 10 ^ 5 Then
                    ZNT2 = 1.6
                ElseIf NL > 6 * 10 ^ 5 And NL <= 1 * 10 ^ 7 Then
                    ZNT2 = 1.6
                    'Straight Line Interporation
                    Xi = 6 * 10 ^ 5
                    Xf = 1 * 10 ^ 7

                    Yi = 1.6
                    Yf = 1.3

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 7 And NL <= 1 * 10 ^ 9 Then
                    ZNT2 = 1.299
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 7
                    Xf = 1 * 10 ^ 9

                    Yi = 1.3
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.001
                    End While
                ElseIf NL > 1 * 10 ^ 9 And NL <= 1 * 10 ^ 10 Then
                    ZNT2 = 1
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 7
                    Xf = 1 * 10 ^ 9

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 10 Then
                    ZNT2 = 0.85
                End If


            Case 27, 28, 29, 31, 32, 33, 34, 35, 36  'Mx, MXp, MXa 

                If NL <= 1 * 10 ^ 5 Then
                    ZNT2 = 1.6
                ElseIf NL > 1 * 10 ^ 5 And NL <= 5 * 10 ^ 7 Then
                    ZNT2 = 1.6
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 5 * 10 ^ 7

                    Yi = 1.6
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 5 * 10 ^ 7 And NL <= 1 * 10 ^ 10 Then
                    ZNT2 = 1
                    'Straight Line Interporation
                    Xi = 5 * 10 ^ 7
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT2 = 0.85
                End If
            Case 41, 42, 43, 44, 45, 46 'Seginite steels

                If NL <= 1 * 10 ^ 5 Then
                    ZNT2 = 1.3
                ElseIf NL > 1 * 10 ^ 5 And NL <= 2 * 10 ^ 6 Then
                    ZNT2 = 1.3
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 2 * 10 ^ 6

                    Yi = 1.3
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 2 * 10 ^ 6 And NL <= 1 * 10 ^ 10 Then
                    ZNT2 = 1
                    'Straight Line Interporation
                    Xi = 2 * 10 ^ 6
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT2 = 0.85
                End If
            Case 19, 20 'Pge (unalloyed cast steels)

                If NL <= 1 * 10 ^ 5 Then
                    ZNT2 = 1.1
                ElseIf NL > 1 * 10 ^ 5 And NL <= 2 * 10 ^ 6 Then
                    ZNT2 = 1.1
                    'Straight Line Interporation
                    Xi = 1 * 10 ^ 5
                    Xf = 2 * 10 ^ 6

                    Yi = 1.1
                    Yf = 1

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 2 * 10 ^ 6 And NL <= 1 * 10 ^ 10 Then
                    ZNT2 = 1
                    'Straight Line Interporation
                    Xi = 2 * 10 ^ 6
                    Xf = 1 * 10 ^ 10

                    Yi = 1
                    Yf = 0.85

                    Dim X2X1 As Double = (Xf - NL) / (NL - Xi)
                    Dim Y2Y1 As Double = (Yf - ZNT2) / (ZNT2 - Yi)
                    While Y2Y1 >= X2X1
                        Y2Y1 = (Yf - ZNT2) / (ZNT2 - Yi)
                        ZNT2 = ZNT2 - 0.01
                    End While
                ElseIf NL > 1 * 10 ^ 9 Then
                    ZNT2 = 0.85
                End If
            Case Else
        End Select
    End Sub

    ''' <summary>
    ''' Recomputes the transverse contact ratio SAlpha from the diameters and turns it into the
    ''' contact ratio factor Zε. The roots are taken on full diameters and the summed roots are
    ''' halved, which equals summing the radius roots; the corrected center distance and the base
    ''' pitch at the operating angle complete the ratio.
    ''' </summary>
    Private Sub Cal_ConRatioFactor_Zsigma()

        'Purpose: Contact ratio factor Used for pinion and Rack contact stress calculations.

        'SAlpha & Z_sigma For Pinion
        '-----------------------------------------Start----------------------------------
        Dim Temp_Var, Temp_Var1, Temp_Var2, Temp_Var3, Temp_Var4 As Double
        ' Divisor m π cos αwt, the base pitch at the operating angle: 5.83 mm at m = 2 and αwt =
        ' 21.85°.
        Temp_Var = ModuleOut * PI * Cos(OperatingPressureAngleOut * (PI / 180))
        If cRackType = RackType.CircularRackExternal Then
            Temp_Var1 = (((TipDiameterPinionOut) ^ 2 - (BaseDiameterPinionOut ^ 2)) ^ (0.5))
            Temp_Var2 = ((TipDiameterRackOut ^ 2 - BaseDiameterRackOut ^ 2) ^ 0.5)

        ElseIf cRackType = RackType.CircularRackInternal Then
            Temp_Var1 = (((TipDiameterPinionOut) ^ 2 - (BaseDiameterPinionOut ^ 2)) ^ (0.5))
            ' Inside an internal rack the tip can lie within the base circle, so the larger
            ' diameter goes first to keep the root real.
            If BaseDiameterRackOut > TipDiameterRackOut Then
                Temp_Var2 = ((BaseDiameterRackOut ^ 2 - TipDiameterRackOut ^ 2) ^ 0.5)
            Else ' -ve root
                Temp_Var2 = ((TipDiameterRackOut ^ 2 - BaseDiameterRackOut ^ 2) ^ 0.5)
            End If

        ElseIf cRackType = RackType.RectangularRack Then
            Temp_Var1 = (((TipDiameterPinionOut) ^ 2 - (BaseDiameterPinionOut ^ 2)) ^ (0.5))
            ' A straight rack has no tip circle; its share is the addendum over sin αwt.
            Temp_Var2 = (AddendumOut / Sin(OperatingPressureAngleOut / 180 * PI))

        End If

        ' a′ sin αwt, with a′ the corrected center distance.
        Temp_Var3 = (ProductCenterDistanceOut * (Sin(Alpha_wt * (PI / 180))))


        If (cRackType = RackType.CircularRackExternal) Or (cRackType = RackType.RectangularRack) Then
            Temp_Var1 = (Temp_Var1 + Temp_Var2) / 2
            Temp_Var4 = Temp_Var1 - Temp_Var3

        ElseIf cRackType = RackType.CircularRackInternal Then

            Temp_Var1 = ((Temp_Var1 - Temp_Var2) / 2)
            Temp_Var4 = Temp_Var1 - Temp_Var3
            ' Abs keeps the internal result positive whichever term is larger.
            Temp_Var4 = Abs(Temp_Var4)
        End If


        SAlpha = (Temp_Var4 / Temp_Var)

        ' SAlpha 1.6 gives Zε = sqrt(0.8) = 0.894; SAlpha 4 gives 0, and anything above 4 gives 1.
        If SAlpha <= 4 Then
            Z_sigma = ((4 - SAlpha) / 3) ^ 0.5
        Else
            Z_sigma = 1
        End If

    End Sub

    ''' <summary>
    ''' Mesh stiffness cγ = c′ (0.75 SAlpha + 0.25), so SAlpha has to be set first. For ISO and JIS
    ''' c′ comes from a tooth-stiffness polynomial in the virtual tooth counts and profile shifts,
    ''' scaled by fixed and load-dependent factors; DIN fixes c′ at 14; ANSI leaves c′ unchanged.
    ''' Example: c′ = 14 and SAlpha 1.6 give 14 × 1.45 = 20.3.
    ''' </summary>
    Private Function Cal_C_Gama() As Double

        Dim f_sh As Double = (1.25 * (ModuleOut * 1000))

        'Pinion and Rack contact stress factor
        If cStdchoosen = Standards.ISO Or cStdchoosen = Standards.JIS Then

            Dim A As Double = 0.04723
            Dim B As Double = 0.15551
            Dim C As Double = 0.25791
            Dim Cx1 As Double = -0.00635
            Dim Cx2 As Double = -0.11654
            Dim Cx3 As Double = -0.00193
            Dim Cx4 As Double = -0.24188
            Dim Cy2 As Double = 0.00529
            Dim Cy4 As Double = 0.00182
            Beta = 0.0

            Dim Zn1, Zn2, Cp, Cg, Cf, Cb, Cj As Double
            ' Beta is 0, so virtual tooth counts equal the real ones; a straight rack uses the
            ' pinion count for both gears.
            If cRackType = RackType.RectangularRack Then
                Zn1 = (NoOfTeethPinionOut / Cos(Beta * (PI / 180)) ^ 3)
                Zn2 = Zn1
            Else
                Zn1 = (NoOfTeethPinionOut / Cos(Beta * (PI / 180)) ^ 3)
                Zn2 = (EffectiveNoOfTeethRackCal / Cos(Beta * (PI / 180)) ^ 3)
            End If

            ' With z1 = 20, z2 = 60 and no shift the polynomial is 0.04723 + 0.15551/20 +
            ' 0.25791/60 = 0.0593, so Cg = 1/Cp = 16.9.
            Cp = A + (B / Zn1) + (C / Zn2) + (Cx1 * UnitCorrectionPinionOut) + (Cx2 * UnitCorrectionPinionOut / Zn1) + (Cx3 * (UnitCorrectionRackOut)) + (Cx4 * (UnitCorrectionRackOut) / Zn2) + (Cy2 * (UnitCorrectionPinionOut) ^ 2) + (Cy4 * UnitCorrectionRackOut ^ 2)

            Cg = 1 / (Cp)

            ' Cf 0.8 and Cb 1 are fixed multipliers.
            Cf = 0.8


            Cb = 1


            ' f_sh / (m × 1000) is 1.25 whatever the module, so the first bracket is 1 +
            ' 0.5(−0.05) = 0.975; the second is 1 at αwt = 20° and 1.037 at 21.85°, giving Cj =
            ' 1.011.
            Cj = (1 + 0.5 * (1.2 - (f_sh / (ModuleOut * 1000)))) * (1 - 0.02 * (20 - OperatingPressureAngleOut))


            ' Load per width Ft KA / (b × 1000) below 100 scales c′ by (load / 100)^0.25; at 100
            ' or more c′ is 14. Ft 1000, KA 1 and b 32 give 0.031, a scale of 0.133 and c′ ≈ 16.9
            ' × 0.8 × 1.011 × 0.133 = 1.81.
            If (cTangentialForce * KA / (FaceWidthPinionOut * 1000)) < 100 Then

                C_dash = (Cg * Cf * Cb * Cj * Cos(Beta * (PI / 180)) * ((cTangentialForce * KA / (FaceWidthPinionOut * 1000)) / 100) ^ 0.25)

            Else
                C_dash = 14
            End If

        ElseIf cStdchoosen = Standards.DIN Then
            C_dash = 14

        End If

        ' ANSI reaches here with the c′ left from earlier, 0 after a reset, so its cγ is 0.
        C_Gama = (C_dash * (0.75 * SAlpha + 0.25))

        Cal_C_Gama = C_Gama

    End Function

    ''' <summary>
    ''' Dynamic factor KV. ANSI: pitch deviations from table RackGear_FPB give a quality number C,
    ''' and KV = (A / (A + sqrt(196.85 v)))^(−B) for C from 6 to 12, else 1. Other standards: the
    ''' ratio N of pinion speed to resonance speed picks subcritical, main-resonance, transition or
    ''' supercritical formulas built from the deviation terms BP and BG and from K_P, and the result
    ''' is raised to at least 1.
    ''' </summary>
    Private Sub Cal_DynamicFactor_KV()

        'Dynamic factor for Pinion and Rack (KV) PinionOut
        Dim cB As Double = 0.32
        Dim cC, cC1, cC2, cC3 As Double
        Dim cD As Double = 0.47
        ' Coefficients depend on the contact ratio: fixed values up to 2, contact-ratio formulas
        ' above; a ratio of 1 or less leaves them 0.
        If ContactRatioOut > 1 And ContactRatioOut <= 2 Then
            cC = 0.34
            cC1 = 0.23
            cC2 = 0.9
            cC3 = 0.47
        ElseIf ContactRatioOut > 2 Then
            cC = 0.57 / (ContactRatioOut - 0.3)
            cC1 = 0.096 / (ContactRatioOut - 1.56)
            cC2 = (0.57 - (0.05 * ContactRatioOut)) / (ContactRatioOut - 1.44)
            cC3 = 0.12 / (ContactRatioOut - 1.74)
        End If

        Dim C As Double
        Dim Cz As Double

        ' Cz is 0.75 up to a contact ratio of 1.5, rises to 1 at 2.5 and stays 1 above.
        If ContactRatioOut > 1 And ContactRatioOut <= 1.5 Then
            Cz = 0.75
        ElseIf ContactRatioOut > 1.5 And ContactRatioOut <= 2.5 Then
            Cz = 0.125 * Sin(PI * (ContactRatioOut - 2)) + 0.875
        ElseIf ContactRatioOut > 2.5 Then
            Cz = 1.0
        End If

        ' Adapter, command and data set are reused for both lookups.
        Dim cDA As New SQLiteDataAdapter
        Dim ds As New DataSet
        Dim selCmd As New SQLiteCommand

        If cStdchoosen = Standards.ANSI Then
            ' Pinion row: its pitch diameter and the module pick the buckets, the accuracy grade
            ' the column.
            RefDiaRange = CShort(Cal_RefDiaRange((PitchDiameterPinionOut)))
            ModuleRange = CShort(Cal_ModuleRange(ModuleOut))

            Dim selectQuery As String = "select GA_" & CStr(GearAccuracy) & " from RackGear_FPB where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange & ""
            selCmd.Connection = rado
            selCmd.CommandText = selectQuery
            cDA.SelectCommand = selCmd
            cDA.Fill(ds)
            ' An empty result leaves fptP at its earlier value, 0 after a reset.
            If ds.Tables(0).Rows.Count <> 0 Then
                fptP = CDbl(ds.Tables(0).Rows(0).Item(0))
            End If

            ' The rack row uses the rack pitch diameter, or the pinion's for a straight rack,
            ' which has none.
            If cRackType = RackType.RectangularRack Then RefDiaRange = CShort(Cal_RefDiaRange((PitchDiameterPinionOut))) Else RefDiaRange = CShort(Cal_RefDiaRange((PitchDiameterRackOut)))
            selectQuery = "select GA_" & CStr(GearAccuracy) & " from RackGear_FPB where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange & ""
            selCmd.Connection = rado
            selCmd.CommandText = selectQuery
            cDA.SelectCommand = selCmd
            ' Clearing first makes Rows(0) after this fill belong to the second query; otherwise
            ' the pinion row would still come first.
            ds.Clear()
            cDA.Fill(ds)
            If ds.Tables(0).Rows.Count <> 0 Then
                fptG = CDbl(ds.Tables(0).Rows(0).Item(0))
            End If


            ' Base pitch deviation fpb = fpt cos αwt for each gear.
            fpbP = fptP * Cos(OperatingPressureAngleOut * (PI / 180))
            fpbG = fptG * Cos(OperatingPressureAngleOut * (PI / 180))

            ' Start C1
            Dim Dsh As Double = TipDiameterPinionOut - 2 * ModuleOut
            ' Quality number from the pinion deviation: C = (ln fpt − ln(0.3m + 0.003 Dsh + 5.2))
            ' / 0.3466 + 5 with Dsh = da − 2m, and a root term for Dsh above 400. Dsh outside
            ' 5–1000 leaves C at 0 before it is rounded.
            If Dsh > 5 And Dsh <= 400 Then

                C = (Log(fptP) - Log(0.3 * ModuleOut + (0.003 * Dsh + 5.2))) / 0.3466 + 5

            ElseIf Dsh > 400 And Dsh <= 1000 Then
                C = ((Log(fptP) - Log(0.3 * ModuleOut + 0.12 * Dsh ^ 0.5 + 4)) / 0.3466 + 5) ' It's a coffecient this for Gear of diameter(mm > 400
            End If

            C = regionalObj.FormatNumber(C, "0") 'This is for ANSI Standard Quiality level range(C) from 6 to 12
            If C >= 6 AndAlso C <= 12 Then
                ' C = 8 gives B = 0.25 × 3^0.667 = 0.52 and A = 50 + 56 × 0.48 = 76.9; at v = 2,
                ' KV = (76.9 / 96.7)^−0.52 = 1.13.
                Dim B As Double = 0.25 * (C - 5) ^ 0.667
                Dim A As Double = 50 + (56 * (1 - B))
                KV = ((A / (A + (196.85 * v) ^ 0.5)) ^ (-B))
            Else
                ' Outside quality 6–12 no dynamic increase is applied.
                KV = 1
            End If

        ElseIf cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or cStdchoosen = Standards.JIS Then


            '##############
            'Reduced mass
            '#############

            Dim Rho As Double = 7.85 * 10 ^ -6
            ' Reduced mass from the pinion's mean of tip and root diameter: Ared = π/8 (Dsh/db)²,
            ' Mred = 1/Rho + 1/(Rho u²), Jred = Ared Dsh² / Mred.
            Dim Dsh As Double = (TipDiameterPinionOut + RootDiameterPinionOut) / 2
            Dim Ared As Double = (PI / 8 * ((Dsh / BaseDiameterPinionOut) ^ 2))
            Dim Mred As Double = (1 / Rho) + (1 / (Rho * (GearRatioOut) ^ 2))

            Dim Jred As Double = Ared * Dsh ^ 2 / Mred

            ' Resonance speed nE1 = 30000 / (π z1) × sqrt(cγ / Jred), so cγ has to be set first; N
            ' below is the pinion speed over it.
            N_E1 = (30000 / (PI * NoOfTeethPinionOut) * (C_Gama / Jred) ^ 0.5)

            Dim N As Double = SpeedPinionOut / N_E1
            'Dynamic factor for Pinion and Rack (KV) RackOut

            Dim K_P As Double

            Dim cSb As Double
            ' cSb bounds the first speed range: 0.5 + 0.35 sqrt(load) for load Ft KA / (100 b)
            ' under 100, else 0.85. A load of 0.25 gives 0.675.
            If (cTangentialForce * KA / (100 * FaceWidthPinionOut)) < 100 Then
                cSb = 0.5 + 0.35 * (cTangentialForce * KA / (100 * FaceWidthPinionOut)) ^ 0.5
            Else
                cSb = 0.85
            End If


            Dim Ba, Bb, B As Double
            '--------------------------Start------------------------------------------------
            'Sigma_Hlim1=970(1.Q -ISO6336;2.MX;3.AMS 6265 refer Page No:48,Child Theory)
            Ba = (0.055555555555555555555555555555556 * ((Sigma_Hlim1 / 97 - 18.45) ^ 2) - 1.5)
            ' Material term B averages (1/18)(σHlim/97 − 18.45)² − 1.5 over both gears; σHlim 1500
            ' gives about −1.0 per gear.
            Bb = (0.055555555555555555555555555555556 * ((Sigma_Hlim2 / 97 - 18.45) ^ 2) - 1.5)
            B = (0.5 * (Ba + Bb))

            ' Fills fpbP and Y_alpha, so it runs before FaP is formed.
            Call Cal_RunAllowance_YAlpha()
            Dim Fa As Double = Y_alpha
            'fa for Pinion(DIN 3961Zahndicker)
            Dim FaP As Double = ((fpbP - Fa) / 1000)
            FaP = ((fpbP - Fa) / 1000)
            ' BP = c′ (fpb − yα)/1000 / (KA Ft / b); BG below takes the same pinion deviation.
            Dim BP As Double = (C_dash * FaP) / ((KA * (cTangentialForce / FaceWidthPinionOut)))

            Dim BG As Double = (C_dash * FaP) / ((KA * (cTangentialForce / FaceWidthPinionOut)))
            ' K_P applies only to grades 6 and below: 1 − c′ B / (KA Ft / b), reset to 1 when not
            ' positive.
            If GearAccuracy <= 6 Then
                K_P = 1 - (C_dash * B / (KA * (cTangentialForce / FaceWidthPinionOut)))
                If K_P <= 0 Then K_P = 1
            Else
                K_P = 1
            End If

            ' N ≤ cSb: KV = N (cB BP + cC BG + cC1 K_P) + 1; between cSb and 1.15 the
            ' main-resonance form without the N factor; from 1.5 up the supercritical terms plus
            ' Cz.
            If N <= cSb Then
                Dim N1 As Double = (cB * BP + cC * BG + cC1 * K_P)
                KV = (N * N1) + 1
            ElseIf N > cSb And N < 1.15 Then
                KV = (cB * BP + cC * BG + cC2 * K_P) + 1
            ElseIf N > 1.15 And N < 1.5 Then
                Dim Y_1, Y_2 As Double
                Y_1 = (cB * BP + cC * BG + cC2 * K_P) + 1
                Y_2 = (cD * BP + cC3 * BG) + Cz
                ' Between 1.15 and 1.5 KV moves linearly from the main-resonance value Y_1 at 1.15
                ' to the supercritical value Y_2 at 1.5; at N = 1.325 it is their mean.
                KV = Y_2 + (Y_1 - Y_2) / 0.35 * (1.5 - N)
            ElseIf N >= 1.5 Then
                KV = (cD * BP + cC3 * BG) + Cz
            End If
            '--------------------------End---------------------------------------------

            If KV <= 1 Then KV = 1 'KV is based on the Speed (<=1) 

        End If


    End Sub

    ''' <summary>
    ''' Maps a diameter in mm to bucket 1–12 (5–20, 20–50, 50–125, up to 8000–10000), stores it in
    ''' RefDiaRange and returns it: 60 mm gives 3, 40 mm gives 2. A diameter below 5 or above 10000
    ''' leaves the previous bucket.
    ''' </summary>
    Function Cal_RefDiaRange(ByVal RefDia As Double) As Double

        'finding Quality level(ANSI)
        If (RefDia >= 5 AndAlso RefDia <= 20) Then
            RefDiaRange = 1
        ElseIf (RefDia > 20 AndAlso RefDia <= 50) Then
            RefDiaRange = 2
        ElseIf (RefDia > 50 AndAlso RefDia <= 125) Then
            RefDiaRange = 3
        ElseIf (RefDia > 125 AndAlso RefDia <= 280) Then
            RefDiaRange = 4
        ElseIf (RefDia > 280 AndAlso RefDia <= 560) Then
            RefDiaRange = 5
        ElseIf (RefDia > 560 AndAlso RefDia <= 1000) Then
            RefDiaRange = 6
        ElseIf (RefDia > 1000 AndAlso RefDia <= 1600) Then
            RefDiaRange = 7
        ElseIf (RefDia > 1600 AndAlso RefDia <= 2500) Then
            RefDiaRange = 8
        ElseIf (RefDia > 2500 AndAlso RefDia <= 4000) Then
            RefDiaRange = 9
        ElseIf (RefDia > 4000 AndAlso RefDia <= 6000) Then
            RefDiaRange = 10
        ElseIf (RefDia > 6000 AndAlso RefDia <= 8000) Then
            RefDiaRange = 11
        ElseIf (RefDia > 8000 AndAlso RefDia <= 10000) Then
            RefDiaRange = 12
        End If

        Cal_RefDiaRange = CDbl(RefDiaRange)

    End Function

    ''' <summary>
    ''' Module buckets 1–8: 0.5–2, 2–3.5, 3.5–6, 6–10, 10–16, 16–25, 25–40, 40–70; module 2 gives 1,
    ''' 2.5 gives 2. Outside 0.5–70 the previous ModuleRange remains, and the result is stored in
    ''' the field as well as returned.
    ''' </summary>
    Function Cal_ModuleRange(ByVal RefModule As Double) As Double

        'finding Quality level(ANSI)
        If (RefModule >= 0.5 AndAlso RefModule <= 2) Then
            ModuleRange = 1
        ElseIf (RefModule > 2 AndAlso RefModule <= 3.5) Then
            ModuleRange = 2
        ElseIf (RefModule > 3.5 AndAlso RefModule <= 6) Then
            ModuleRange = 3
        ElseIf (RefModule > 6 AndAlso RefModule <= 10) Then
            ModuleRange = 4
        ElseIf (RefModule > 10 AndAlso RefModule <= 16) Then
            ModuleRange = 5
        ElseIf (RefModule > 16 AndAlso RefModule <= 25) Then
            ModuleRange = 6
        ElseIf (RefModule > 25 AndAlso RefModule <= 40) Then
            ModuleRange = 7
        ElseIf (RefModule > 40 AndAlso RefModule <= 70) Then
            ModuleRange = 8
        End If

        Cal_ModuleRange = CDbl(ModuleRange)

    End Function

    ''' <summary>
    ''' Running-in allowance yα for pinion and rack from their base pitch deviations, material and
    ''' velocity, averaged into Y_alpha. It repeats the deviation lookup of the ANSI dynamic branch,
    ''' so fpbP and fpbG are also filled for the other standards; KH_alpha and the outputs read
    ''' them.
    ''' </summary>
    Sub Cal_RunAllowance_YAlpha()

        Dim cDA As New SQLiteDataAdapter
        Dim ds As New DataSet
        Dim selCmd As New SQLiteCommand
        ' Buckets from the module and the pinion pitch diameter pick the pinion row.
        ModuleRange = CShort(Cal_ModuleRange(ModuleOut))
        RefDiaRange = CShort(Cal_RefDiaRange(PitchDiameterPinionOut))
        Dim selectQuery As String = "select GA_" & CStr(GearAccuracy) & " from RackGear_FPB where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange & ""
        ' A failing first query is passed on and ends the run the same way. The second query is not
        ' wrapped, so its failure ends the run through the handler in Main_RackCalculations.
        Try

            selCmd.Connection = rado
            selCmd.CommandText = selectQuery
            cDA.SelectCommand = selCmd
            cDA.Fill(ds)
        Catch ex As Exception
            Throw
        End Try

        ' An empty result leaves fptP at its earlier value.
        If ds.Tables(0).Rows.Count <> 0 Then
            fptP = CDbl(ds.Tables(0).Rows(0).Item(0))
        End If

        ' The rack row uses the rack pitch diameter, or the pinion's for a straight rack.
        If cRackType = RackType.RectangularRack Then RefDiaRange = CShort(Cal_RefDiaRange((PitchDiameterPinionOut))) Else RefDiaRange = CShort(Cal_RefDiaRange((PitchDiameterRackOut)))
        selectQuery = "select GA_" & CStr(GearAccuracy) & " from RackGear_FPB where RefDiaRange=" & RefDiaRange & " and ModuleRange=" & ModuleRange & ""
        selCmd.Connection = rado
        selCmd.CommandText = selectQuery
        cDA.SelectCommand = selCmd
        ' Cleared so Rows(0) after the second fill is the rack row.
        ds.Clear()
        cDA.Fill(ds)
        If ds.Tables(0).Rows.Count <> 0 Then
            fptG = CDbl(ds.Tables(0).Rows(0).Item(0))
        End If


        ' Base pitch deviations from the looked-up values and the operating pressure angle.
        fpbP = fptP * Cos(OperatingPressureAngleOut * (PI / 180))
        fpbG = fptG * Cos(OperatingPressureAngleOut * (PI / 180))

        'Relevant Run Allowance YAlpha
        '---------------------------Start-----------------------------------------------------
        'Purpose: Selecting material and check the material factor.
        'Member variables: Y_alpha1, Y_alpha2

        Select Case PinionMaterial
            ' Group 0 and all steel IDs, including 27–36, share this rule: fpb 9.4 and σHlim 1500
            ' give 1.0.
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36
                ' For steel groups the value is 160 × fpb / σHlim. Between 5 and 10 m/s it is
                ' capped at 12800 / σHlim and above 10 m/s at 6400 / σHlim. At every speed it is
                ' capped at 16.
                Y_alpha1 = 160.0 * fpbP / Sigma_Hlim1
                If v <= 5 Then
                    Y_alpha1 = 160.0 * fpbP / Sigma_Hlim1
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha1 > (12800.0 / Sigma_Hlim1) Then
                        Y_alpha1 = (12800.0 / Sigma_Hlim1)
                    Else
                        Y_alpha1 = Y_alpha1
                    End If

                ElseIf v > 10 Then
                    If Y_alpha1 > (6400.0 / Sigma_Hlim1) Then
                        Y_alpha1 = (6400.0 / Sigma_Hlim1)
                    Else
                        Y_alpha1 = Y_alpha1
                    End If

                End If
                'Correction
                If Y_alpha1 >= 16 Then
                    Y_alpha1 = 16
                Else
                    Y_alpha1 = Y_alpha1
                End If
            Case 19, 20  'GRAY IRON
                ' IDs 19 and 20: 0.075 × fpb, at most 3.
                Y_alpha1 = (0.075 * fpbP)
                'Correction
                If Y_alpha1 >= 3 Then
                    Y_alpha1 = 3
                Else
                    Y_alpha1 = Y_alpha1
                End If
            Case 41, 42, 43, 44, 45, 46  'NODULAR GRAPHITE
                ' IDs 41–46: 0.275 × fpb, capped at 22 between 5 and 10 and at 11 above 10; up to
                ' 5 no cap applies.
                Y_alpha1 = (0.275 * fpbP)
                'Correction
                If (v <= 5) Then
                    Y_alpha1 = (0.275 * fpbP)
                ElseIf (v > 5 And v <= 10) Then
                    If Y_alpha1 > 22 Then
                        Y_alpha1 = 22
                    Else
                        Y_alpha1 = Y_alpha1
                    End If

                ElseIf (v > 10) Then
                    If Y_alpha1 > 11 Then
                        Y_alpha1 = 11
                    Else
                        Y_alpha1 = Y_alpha1
                    End If

                End If

        End Select

        ' The rack repeats the same rules with fpbG and its own limit.
        Select Case RackMaterial
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 27, 28, 29, 30, 31, 32, 33, 34, 35, 36

                Y_alpha2 = 160.0 * fpbG / Sigma_Hlim2

                If v <= 5 Then
                    Y_alpha2 = 160.0 * fpbG / Sigma_Hlim2
                ElseIf v > 5 And v <= 10 Then
                    If Y_alpha2 > (12800.0 / Sigma_Hlim2) Then
                        Y_alpha2 = (12800.0 / Sigma_Hlim2)
                    Else
                        Y_alpha2 = Y_alpha2
                    End If

                ElseIf v > 10 Then
                    If Y_alpha2 > (6400.0 / Sigma_Hlim2) Then
                        Y_alpha2 = (6400.0 / Sigma_Hlim2)
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                End If
                'Correction
                If Y_alpha2 >= 16 Then
                    Y_alpha2 = 16
                Else
                    Y_alpha2 = Y_alpha2
                End If
            Case 19, 20  'GRAY IRON
                Y_alpha2 = (0.075 * fpbG)
                'Correction
                If Y_alpha2 >= 3 Then
                    Y_alpha2 = 3
                Else
                    Y_alpha2 = Y_alpha2
                End If
            Case 41, 42, 43, 44, 45, 46  'NODULAR GRAPHITE
                Y_alpha2 = (0.275 * fpbG)
                'Correction
                If (v <= 5) Then
                    Y_alpha2 = (0.275 * fpbG)
                ElseIf (v > 5 And v <= 10) Then
                    If Y_alpha2 > 22 Then
                        Y_alpha2 = 22
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                ElseIf (v > 10) Then
                    If Y_alpha2 > 11 Then
                        Y_alpha2 = 11
                    Else
                        Y_alpha2 = Y_alpha2
                    End If
                End If


        End Select
        ' Mean of both sides, e.g. 1.0 and 1.4 give 1.2. An ID outside the listed groups keeps
        ' that side's previous value.
        Y_alpha = ((Y_alpha1 + Y_alpha2) / 2)
        '----------------------------------End-----------------------------------------------------

    End Sub

    ''' <summary>
    ''' Velocity factor ZV: Czv = Czl + 0.02, with Czl from the same limit-stress bands as the
    ''' lubricant factor, then ZV = Czv + 2(1 − Czv)/sqrt(0.8 + 32/v). Czl 0.83 and v = 2 give Czv
    ''' 0.85 and ZV = 0.85 + 0.3/4.10 = 0.923. At v = 0, 32/v is infinite and ZV equals Czv.
    ''' </summary>
    Private Sub Cal_VelocityFactor_ZV()

        'Purpose: Calculating velocity factor for pinion and gear based on AGMA formulae(chilled in AGMA dataset)
        '-----------------------------------------Start----------------------------------
        ' ZV1 PINIONOut
        If Sigma_Hlim1 < 850 Then
            Czl1 = 0.83
        ElseIf Sigma_Hlim1 >= 850 And Sigma_Hlim1 <= 1200 Then
            Czl1 = (Sigma_Hlim1 / 4374 + 0.6357)
        ElseIf Sigma_Hlim1 > 1200 Then
            Czl1 = 0.91
        End If
        ' ZV2 GearOut
        If Sigma_Hlim2 < 850 Then
            Czl2 = 0.83
        ElseIf Sigma_Hlim2 >= 850 And Sigma_Hlim2 <= 1200 Then
            Czl2 = (Sigma_Hlim2 / 4374 + 0.6357)
        ElseIf Sigma_Hlim2 > 1200 Then
            Czl2 = 0.91
        End If
        Czv1 = Czl1 + 0.02
        Czv2 = Czl2 + 0.02
        zv1 = Czv1 + (2 * (1 - Czv1) / ((0.8 + (32 / v)) ^ 0.5))
        zv2 = Czv2 + (2 * (1 - Czv2) / ((0.8 + (32 / v)) ^ 0.5))

    End Sub

    ''' <summary>
    ''' Face load factor KHβ for contact. ANSI uses an empirical form 1 + 0.8 (Ce + Sk) from the
    ''' face width and the pinion working diameter. The other standards estimate mesh misalignment
    ''' from pinion deformation and the tabled helix slope deviation, reduce it by running-in and
    ''' turn it into KHβ through the mesh stiffness, so KV and C_Gama have to be set first.
    ''' </summary>
    Private Sub Cal_FaceLoadFactor_KHbeta()

        'KH-beta (Face load factor-Contact stress) 
        '-----------------------------------------Start----------------------------------
        'Purpose: Calculates the face load factor in contact stress for both pinion and rack.
        Dim ds1 As New DataSet
        Dim selCmd As New SQLiteCommand
        Dim cDA1 As New SQLiteDataAdapter

        Dim Beta_Var, d_w1_Var As Double
        Dim Ce_var, F_pbetaRange, Sk_Var As Double
        Dim Z_epsilon As Double = 1
        If cStdchoosen = Standards.ANSI Then

            Beta_Var = 0.8

            ' dw1 comes from the corrected center distance: 2a′/(u + 1) external, 2a′/(u − 1)
            ' internal, the working pitch diameter for a straight rack; a′ = 81 and u = 3 give
            ' 40.5.
            d_w1_Var = ProductCenterDistanceOut

            If cRackType = RackType.CircularRackExternal Then
                d_w1 = (2 * d_w1_Var) / (GearRatioOut + 1)
            ElseIf cRackType = RackType.CircularRackInternal Then
                d_w1 = (2 * d_w1_Var) / (GearRatioOut - 1)
            ElseIf cRackType = RackType.RectangularRack Then
                d_w1 = WorkingPitchDiameterPinionOut
            End If

            ' b/(10 dw1), not below 0.05: b = 40, dw1 = 60 give 0.0667.
            Z_epsilon = (FaceWidthPinionOut / (10 * d_w1))
            If Z_epsilon < 0.05 Then
                Z_epsilon = 0.05
            Else
                Z_epsilon = Z_epsilon
            End If

            ' Ce steps with face width: up to 25, up to 432 with a linear term, up to 1020 with a
            ' quadratic term; above 1020 it stays 0. For b = 40: 0.0667 − 0.0375 + 0.0197 =
            ' 0.0489, Sk = 0.273, and KHβ = 1 + 0.8 × 0.322 = 1.258.
            If FaceWidthPinionOut <= 25 Then
                Ce_var = Z_epsilon - 0.025
            ElseIf FaceWidthPinionOut > 25 And FaceWidthPinionOut <= 432 Then
                Ce_var = Z_epsilon - 0.0375 + 0.000492 * FaceWidthPinionOut
            ElseIf FaceWidthPinionOut > 432 And FaceWidthPinionOut <= 1020 Then
                'This is Moderate wear Effect
                Ce_var = Z_epsilon - 0.1109 + 0.000815 * FaceWidthPinionOut - 0.000000353 * (FaceWidthPinionOut ^ 2)
            End If

            F_pbetaRange = 1

            Sk_Var = (0.247 + (0.000657 * FaceWidthPinionOut) + (-0.0000001186 * (FaceWidthPinionOut ^ 2)))

            'KH-beta - Start
            KH_beta = 1 + (Beta_Var * ((Ce_var * F_pbetaRange) + (Sk_Var * 1)))
        ElseIf cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or cStdchoosen = Standards.JIS Then
            '*******************************************************************
            'Mesh misalignment and face load factor (ISO 6336-1)
            '*******************************************************************

            Dim X1, D As Double

            Dim ZHstar, Zhstar1, Zhstar2 As Double
            ' Running-in factor per gear 1 − 320/σHlim, replaced by 0.85 when not positive, then
            ' averaged; 1500 gives 0.787.
            Zhstar1 = 1 - (320 / Sigma_Hlim1)
            Zhstar2 = 1 - (320 / Sigma_Hlim2)
            If Zhstar1 <= 0 Then Zhstar1 = 0.85
            If Zhstar2 <= 0 Then Zhstar2 = 0.85
            ZHstar = (Zhstar1 + Zhstar2) / 2

            ' Deformation term D = 133 s / da² × (da/df)^4 from the pinion thickness, tip and root
            ' diameters; X1 below equals (1 + D)(b/da)² since −3 + 3 cancels.
            D = 1.33 * 100 * ToothThicknessPinionOut / (TipDiameterPinionOut ^ 2) * ((TipDiameterPinionOut / RootDiameterPinionOut) ^ 4)


            X1 = (1 + D - 3 + 3) * ((FaceWidthPinionOut / TipDiameterPinionOut) ^ 2)

            Dim edp As Double = 0.012 * X1

            Dim LbyFbeta1 As Double          ' L/Ftha1 in mm
            Dim LF1 As Double          ' Load applied on a spur gear in N
            ' LF1 = Ft KA KV is the load including dynamics; LbyFbeta1 = 0.012 X1 × LF1 / b.
            LF1 = cTangentialForce * KA * KV
            LbyFbeta1 = (edp * (LF1 / FaceWidthPinionOut))

            RefDiaRange = CShort(Cal_RefDiaRange(PitchDiameterPinionOut))
            FaceWidthRange = CShort(Cal_FaceWidthRange(FaceWidthPinionOut))
            ' Row by pinion pitch diameter and face width bucket, column by accuracy grade.
            Dim selectQuery As String = "select GA_" & CStr(GearAccuracy) & " from RackGear_FHB where RefDiaRange=" & RefDiaRange & " and FaceWidthRange=" & FaceWidthRange & ""

            selCmd.Connection = rado
            selCmd.CommandText = selectQuery
            cDA1.SelectCommand = selCmd
            cDA1.Fill(ds1)
            ' No matching row leaves FH_beta at its earlier value, 0 after a reset.
            If ds1.Tables(0).Rows.Count <> 0 Then
                FH_beta = CDbl(ds1.Tables(0).Rows(0).Item(0))
            End If


            Dim a25, b5, fhbx1 As Double
            a25 = 0.5 * FH_beta
            ' The lower bound for F_bx is the larger of 0.5 FHβ and 0.005 LF1/b.
            b5 = 0.005 * (LF1 / FaceWidthPinionOut)

            If a25 > b5 Then
                fhbx1 = a25
            Else
                fhbx1 = b5
            End If

            Dim Ff As Double
            Ff = 0.5 * FH_beta

            'F_beta_x
            F_bx = 1.33 * LbyFbeta1 + Ff
            'F_beta_x cannnot be less than the minimum value
            If F_bx >= fhbx1 Then
                ' F_bx = 1.33 × LbyFbeta1 + 0.5 FHβ, raised to the bound when below it.
                F_bx = F_bx
            Else
                F_bx = fhbx1
            End If

            'F_beta_y
            F_by = F_bx * ZHstar

            ' F_by = F_bx × the averaged running-in factor.
            Dim K_hbeta_s_w As Double
            K_hbeta_s_w = FaceWidthPinionOut * F_by * C_Gama / (2 * LF1)

            ' With r = b Fβy cγ / (2 LF1), r ≥ 1 gives sqrt(2 Fβy cγ b / LF1) = sqrt(4r) and r < 1
            ' gives 1 + r; both give 2 at r = 1, so the two forms join.
            If (K_hbeta_s_w >= 1) Then
                KH_beta = (2 * F_by * C_Gama * FaceWidthPinionOut / LF1) ^ 0.5

            ElseIf (K_hbeta_s_w < 1) Then
                KH_beta = 1 + (F_by * C_Gama * FaceWidthPinionOut / (2 * LF1))
            End If
            '--------------------------------End---------------------------------------------

        End If

    End Sub

    ''' <summary>
    ''' Face width buckets 1–9: 4–10, 10–20, 20–40, 40–80, 80–160, 160–250, 250–400, 400–650,
    ''' 650–1000; 32 and 40 both give 3. Outside 4–1000 the previous FaceWidthRange stays, and the
    ''' result is stored in the field as well as returned.
    ''' </summary>
    Function Cal_FaceWidthRange(ByVal RefFaceWidth As Double) As Double
        'find face width which lie within range
        If (RefFaceWidth >= 4 AndAlso RefFaceWidth <= 10) Then
            FaceWidthRange = 1
        ElseIf (RefFaceWidth > 10 AndAlso RefFaceWidth <= 20) Then
            FaceWidthRange = 2
        ElseIf (RefFaceWidth > 20 AndAlso RefFaceWidth <= 40) Then
            FaceWidthRange = 3
        ElseIf (RefFaceWidth > 40 AndAlso RefFaceWidth <= 80) Then
            FaceWidthRange = 4
        ElseIf (RefFaceWidth > 80 AndAlso RefFaceWidth <= 160) Then
            FaceWidthRange = 5
        ElseIf (RefFaceWidth > 160 AndAlso RefFaceWidth <= 250) Then
            FaceWidthRange = 6
        ElseIf (RefFaceWidth > 250 AndAlso RefFaceWidth <= 400) Then
            FaceWidthRange = 7
        ElseIf (RefFaceWidth > 400 AndAlso RefFaceWidth <= 650) Then
            FaceWidthRange = 8
        ElseIf (RefFaceWidth > 650 AndAlso RefFaceWidth <= 1000) Then
            FaceWidthRange = 9
        End If

        Cal_FaceWidthRange = CDbl(FaceWidthRange)

    End Function

    ''' <summary>
    ''' Elasticity factor from equal moduli of 85000 and Poisson's ratios of 0.3 for both gears,
    ''' independent of the chosen materials: sqrt(1 / (π × 2 × 0.91 / 85000)) = 121.9.
    ''' </summary>
    Private Sub Cal_ElasticityFactor_ZE()

        'Purpose: Elasticity factor for Pinion and Gear.
        'Variables Used: ZE1,ZE2,ZE,Modulus of elasticity,Poisson Coefficient.
        '-----------------------------------------Start----------------------------------
        Dim E1, E2, Pi_Varepsilon, YMu1, YMu2 As Double
        E1 = 85000     'N/mm^2       'E1.Module of  elasticity
        E2 = 85000          'E2.Module of  elasticity
        Mu1 = 0.3                   'Poisson Coefficient
        Mu2 = 0.3
        Pi_Varepsilon = 1

        YMu1 = (1 - (Mu1 ^ 2)) / E1
        YMu2 = (1 - (Mu2 ^ 2)) / E2
        ZE = (Pi_Varepsilon / (PI * (YMu1 + YMu2))) ^ 0.5

    End Sub

    ''' <summary>
    ''' Transverse load factor KHα from contact ratio, mesh stiffness, base pitch deviation less
    ''' run-in allowance and load per width, then bounded between 1 and an upper limit. For ANSI cγ
    ''' is 0, so the value is at most 0.9 and ends at 1.
    ''' </summary>
    Private Sub Cal_FaceLoadFactor_KHalpha()

        'Purpose: Calculation of face load factor in contact stress for pinion and rack
        'Variables Used: Eps_alpha,KHalpha
        '-----------------------------------------Start----------------------------------
        Dim tmp_Var, Eps_gamma As Double
        tmp_Var = (cTangentialForce * KA * KV * KH_beta)
        If ContactRatioOut <= 2 Then
            ' Contact ratio 2 or less: ε/2 × (0.9 + 0.4 cγ (fpb − yα) / (Ft KA KV KHβ / b)).
            KH_alpha = (ContactRatioOut / 2) * (0.9 + (0.4 * ((C_Gama * (fpbP - Y_alpha) / (tmp_Var / FaceWidthPinionOut)))))
        ElseIf ContactRatioOut > 2 Then
            KH_alpha = 0.9 + (0.4 * ((2 * (ContactRatioOut - 1) / ContactRatioOut) ^ 0.5) * (C_Gama * (fpbP - Y_alpha) / (tmp_Var / FaceWidthPinionOut)))
        End If
        Eps_gamma = (0)
        ' With Eps_gamma 0 the upper limit sqrt(ε²)/(ε Zε²) reduces to 1/Zε², 1.25 for Zε = 0.894.
        Dim TempVar As Double = ((ContactRatioOut ^ 2 + Eps_gamma ^ 2) ^ 0.5) / (ContactRatioOut * (Z_sigma ^ 2))
        If KH_alpha > TempVar Then
            KH_alpha = TempVar
        End If

        If KH_alpha < 1 Then
            KH_alpha = 1
        End If

    End Sub

    ''' <summary>
    ''' Zone factor ZH = sqrt(2 cos β cos αwt / (cos² αwt sin αwt)) with β = 0; since Alpha_wt
    ''' equals OperatingPressureAngleOut this is sqrt(2 / (cos αwt sin αwt)), 2.495 at 20°.
    ''' </summary>
    Private Sub Cal_ZoneFactor_ZH()

        'ANSI dataset
        'Purpose: f Transverse Operating Pressure Angle,Inverse Angle,Helical Angle
        'parameters to find Zone factor for Pinion and rack.
        'Assumptions: Inverse angle = 0

        '-------------------------------------------------Start----------------------------------------------------
        'Helix Angle change into radian
        Dim Temp_VarBeta As Double = 0.0  ' Beta  

        'Variable Declarations
        Dim TempVar1, TempVar2 As Double
        'Beta = 0 in case of ANSI
        TempVar1 = (2 * (Cos(Temp_VarBeta * (PI / 180)) * Cos(Alpha_wt * (PI / 180))))

        TempVar2 = (Cos(OperatingPressureAngleOut * (PI / 180)) ^ 2) * Sin(Alpha_wt * (PI / 180))

        ZH = (TempVar1 / TempVar2) ^ 0.5

    End Sub

    ''' <summary>
    ''' Hardening factor ZW. Both hardness values are set to 500 here, so ANSI gets a ratio of 1, a
    ''' coefficient of 0 and ZW = 1, and the other standards take the over-470 branch with ZW = 1.
    ''' </summary>
    Private Function Cal_HardeningFactor_ZW()

        'Purpose: Calculate hardness ratio for pinion and rack
        'Hardening factor formulae with respect to the hardness ratio for rack and pinion.
        'ZW=1+Chhch(Gr-1)
        'Hardness parameters are selected based on material type.
        '-----------------------------------------Start----------------------------------
        Dim C_Varh_ch As Double
        Dim Temp_VarHb As Double
        If cStdchoosen = Standards.ANSI Then

            'Purpose: Calculation of hardening factor for pinion and rack
            'These values are selected from the dataset based on the hardness parameters' selection.

            HB1 = 500
            HB2 = 500

            Temp_VarHb = (HB1 / HB2)

            'Hardening factor C_Varh_ch
            If Temp_VarHb < 1.2 Then
                C_Varh_ch = 0
            ElseIf Temp_VarHb > 1.2 And Temp_VarHb <= 1.7 Then
                C_Varh_ch = 0.00898 * Temp_VarHb - 0.00829
            ElseIf Temp_VarHb > 1.7 Then
                C_Varh_ch = 0.00698
            End If

            ' ZW = 1 + C (u − 1); with C = 0 the ratio has no effect.
            ZW1 = (1 + (C_Varh_ch * (GearRatioOut - 1)))
            ZW2 = ZW1


        ElseIf cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or cStdchoosen = Standards.JIS Then
            HB1 = 500
            HB2 = 500

            If HB1 < 130 Then
                ZW1 = 1.2
            ElseIf HB1 > 130 And HB1 < 470 Then
                ZW1 = 1.2 - ((HB1 - 130) / 1700)
            ElseIf HB1 > 470 Then
                ZW1 = 1
            End If

            If HB2 < 130 Then
                ZW2 = 1.2
            ElseIf HB2 > 130 And HB2 < 470 Then
                ZW2 = 1.2 - ((HB2 - 130) / 1700)
            ElseIf HB2 > 470 Then
                ZW2 = 1
            End If
        End If

    End Function

    ''' <summary>
    ''' Tooth form factor YFa for pinion and rack. The root tangent angle θ comes from four
    ''' fixed-point passes θ = 2G/zn tan θ − H starting at π/6; the root chord sFn/m and the bending
    ''' arm hFa/m follow from it. The internal rack uses its own arm formula and a straight rack
    ''' copies the pinion value. The operating pressure angle is used wherever a profile angle
    ''' appears.
    ''' </summary>
    Private Sub Cal_FormFactor_YFa()

        'Finding form factor for pinion and rack
        'Inputs:OperatingPressureAngleOut,UnitCorrectionRackOut,UnitCorrectionPinionOut,Beta,PitchDiameterPinionOut,PitchDiameterRackOut,ModuleOut
        'Outputs:SFn1_mn, SFn2_mn, hfa1_mn, hfa2_mn, YFa1 and YFa2

        Dim Temp_A, Temp_B, Temp_C, Temp_D, E1, E2, G1, G2, H1, H2 As Double
        Dim ThetaIter1(3), ThetaIter2(3) As Double
        Dim m As Short
        Dim ThetaMin, hfP1, hfP2, SpP1, AlphaP1, AlphaP2 As Double
        Dim RootFilletP As Double = RootFilletPinionOut
        Dim RootFilletR As Double = RootFilletRackOut
        hfP1 = 1.25
        hfP2 = 1.25
        ' With Beta 0 the virtual counts equal the pinion count and NoOfTeethRackOut, the rack's
        ' in-mesh tooth count.
        Dim Zn1 As Double = NoOfTeethPinionOut / Cos(Beta * (PI / 180)) ^ 3
        Dim Zn2 As Double = NoOfTeethRackOut / Cos(Beta * (PI / 180)) ^ 3
        AlphaP1 = OperatingPressureAngleOut
        AlphaP2 = OperatingPressureAngleOut
        ' The SpP terms are 0, so Temp_B below drops out of E.
        SpP1 = 0
        Dim SpP2 As Double = 0

        'Pinion
        Temp_A = hfP1 * Tan(OperatingPressureAngleOut * (PI / 180))
        Temp_B = SpP1 * (Tan(OperatingPressureAngleOut * (PI / 180)) - Tan(AlphaP1 * (PI / 180)))
        Temp_C = (1 - Sin(OperatingPressureAngleOut * (PI / 180))) * (RootFilletP / Cos(AlphaP1 * (PI / 180)))
        ' E = πm/4 − hfP tan α − ρ(1 − sin α)/cos α, with hfP 1.25.
        E1 = PI / 4 * ModuleOut - Temp_A + Temp_B - Temp_C

        'Rack
        Temp_A = hfP2 * Tan(OperatingPressureAngleOut * (PI / 180))
        Temp_B = SpP2 * (Tan(OperatingPressureAngleOut * (PI / 180)) - Tan(AlphaP2 * (PI / 180)))
        Temp_C = (1 - Sin(OperatingPressureAngleOut * (PI / 180))) * (RootFilletR / Cos(AlphaP2 * (PI / 180)))
        E2 = PI / 4 * ModuleOut - Temp_A + Temp_B - Temp_C

        ' G = ρ/m − hfP/m + x and H = 2/zn (π/2 − E/m) − π/3 feed the θ iteration.
        G1 = RootFilletP / ModuleOut - hfP1 / ModuleOut + UnitCorrectionPinionOut
        G2 = RootFilletR / ModuleOut - hfP2 / ModuleOut + UnitCorrectionRackOut
        H1 = 2 / Zn1 * (PI / 2 - E1 / ModuleOut) - PI / 3
        H2 = 2 / Zn2 * (PI / 2 - E2 / ModuleOut) - PI / 3

        'Iteration for the tangent angle theta
        Dim Theta1 As Double = PI / 6
        Dim Theta2 As Double = PI / 6
        ' Four passes for both gears; the chord and arm below use θ from the last pass.
        For m = 0 To 3
            Theta1 = 2 * G1 / Zn1 * Tan(Theta1) - H1
            Theta2 = 2 * G2 / Zn2 * Tan(Theta2) - H2
            ThetaIter1(m) = Theta1
            ThetaIter2(m) = Theta2
        Next

        'minimum value for 4 iterations
        ThetaMin = ThetaIter1(0)
        For m = 1 To 3
            If ThetaMin >= ThetaIter1(m) Then ThetaMin = ThetaIter1(m)
        Next

        'Tooth root chord
        Temp_A = Zn1 * Sin(PI / 3 - Theta1)
        Temp_B = 3 ^ 0.5 * (G1 / Cos(Theta1) - RootFilletP / ModuleOut)
        ' sFn/m = zn sin(π/3 − θ) + √3 (G/cos θ − ρ/m), the same form for the rack below.
        SFn1_mn = Temp_A + Temp_B

        Temp_A = Zn2 * Sin(PI / 3 - Theta2)
        Temp_B = 3 ^ 0.5 * (G2 / Cos(Theta2) - RootFilletR / ModuleOut)
        SFn2_mn = Temp_A + Temp_B

        'Bending moment arm for pinion
        Temp_A = Cos(OperatingPressureAngleOut * (PI / 180))
        Temp_B = 1 + (TipDiameterPinionOut - PitchDiameterPinionOut) / (ModuleOut * Zn1)
        Temp_C = Temp_A / Temp_B
        Dim GammaE1, GammaE2, InvAlphaEn1, InvAlphaEn2, AlphaFen1, AlphaFen2, RhoF1, RhoF2, InvAlpha As Double
        ' Atan(−x/sqrt(1 − x²)) + 2 Atan(1) is arccos x, here in degrees: αen = arccos(cos α / (1
        ' + (da − d)/(m zn))).
        Dim AlphaEn1 As Double = (Atan(-Temp_C / Sqrt(-Temp_C * Temp_C + 1)) + 2 * Atan(1)) * (180 / PI)
        InvAlpha = Tan(OperatingPressureAngleOut * (PI / 180)) - OperatingPressureAngleOut * (PI / 180)
        InvAlphaEn1 = Tan(AlphaEn1 * (PI / 180)) - AlphaEn1 * (PI / 180)
        Temp_A = (PI / 2 + 2 * Tan(OperatingPressureAngleOut * (PI / 180)) * UnitCorrectionPinionOut) / Zn1
        GammaE1 = Temp_A + InvAlpha - InvAlphaEn1
        AlphaFen1 = AlphaEn1 - GammaE1
        Temp_A = Cos(Theta1) * (Zn1 * Cos(Theta1) ^ 2 - 2 * G1)
        RhoF1 = RootFilletP / ModuleOut - 2 * G1 ^ 2 / Temp_A
        Temp_A = Cos(OperatingPressureAngleOut * (PI / 180)) / Cos(AlphaFen1 * (PI / 180))
        Temp_B = Cos(PI / 3 - Theta1)
        ' hFa/m = ½ zn (cos α / cos αFen − cos(π/3 − θ)) + ½ (ρF − G/cos θ), where ρF/m = ρ/m −
        ' 2G²/(cos θ (zn cos² θ − 2G)).
        hfa1_mn = 0.5 * Zn1 * (Temp_A - Temp_B) + 0.5 * (RhoF1 - G1 / Cos(Theta1))

        'Bending moment arm for rack
        Dim AlphaEn2, Dan2 As Double
        Dim AuxAngle As Double = 0
        If cRackType = RackType.CircularRackExternal Or cRackType = RackType.RectangularRack Then
            Temp_A = Cos(OperatingPressureAngleOut * (PI / 180))
            If cRackType = RackType.RectangularRack Then
                ' A straight rack has no tip diameter, so 2 × addendum takes the place of da − d.
                Temp_B = 1 + 2 * AddendumOut / (ModuleOut * Zn2)
            Else
                Temp_B = 1 + (TipDiameterRackOut - PitchDiameterRackOut) / (ModuleOut * Zn2)
            End If
            Temp_C = Temp_A / Temp_B
            AlphaEn2 = (Atan(-Temp_C / Sqrt(-Temp_C * Temp_C + 1)) + 2 * Atan(1)) * (180 / PI)
            InvAlpha = Tan(OperatingPressureAngleOut * (PI / 180)) - OperatingPressureAngleOut * (PI / 180)
            InvAlphaEn2 = Tan(AlphaEn2 * (PI / 180)) - AlphaEn2 * (PI / 180)
            Temp_A = (PI / 2 + 2 * Tan(OperatingPressureAngleOut * (PI / 180)) * UnitCorrectionRackOut) / Zn2
            GammaE2 = Temp_A + InvAlpha - InvAlphaEn2
            AlphaFen2 = AlphaEn2 - GammaE2
            Temp_A = Cos(Theta2) * (Zn2 * Cos(Theta2) ^ 2 - 2 * G2)
            RhoF2 = RootFilletR / ModuleOut - 2 * G2 ^ 2 / Temp_A
            Temp_A = Cos(OperatingPressureAngleOut * (PI / 180)) / Cos(AlphaFen2 * (PI / 180))
            Temp_B = Cos(PI / 3 - Theta2)
            hfa2_mn = 0.5 * Zn2 * (Temp_A - Temp_B) + 0.5 * (RhoF2 - G2 / Cos(Theta2))
        ElseIf cRackType = RackType.CircularRackInternal Then
            ' With AuxAngle 0 the bracket below reduces to (df − da)/(2m): df = 125, da = 116, m =
            ' 2 give 2.25, from which the tangent and fillet terms are subtracted.
            Dim Dn2 As Double = NoOfTeethRackOut / Cos(Beta * (PI / 180)) ^ 3 * ModuleOut
            Dan2 = Dn2 / Cos(AuxAngle * (PI / 180)) ^ 2 + TipDiameterRackOut - PitchDiameterRackOut
            Temp_A = (Dn2 / Cos(AuxAngle * (PI / 180)) ^ 2 + RootDiameterRackOut - PitchDiameterRackOut - Dan2) / (2 * ModuleOut)
            Temp_B = (hfP2 / ModuleOut - Temp_A) * Tan(OperatingPressureAngleOut * (PI / 180))
            Temp_C = (PI / 4 + Temp_B) * Tan(OperatingPressureAngleOut * (PI / 180))
            Temp_D = RootFilletR / ModuleOut * (1 - Sin(PI / 6))
            hfa2_mn = Temp_A - Temp_C - Temp_D
        End If

        'Base helix angles
        Temp_A = BaseDiameterPinionOut * Tan(Beta * (PI / 180))
        ' AngleP and AngleR are declared without a value and stay 0, so with Beta 0 both base
        ' helix angles and the recomputed AlphaEn1 and AlphaEn2 end at 0 and their cosines below
        ' are 1.
        Dim AngleP As Double
        Temp_B = PitchDiameterPinionOut * Cos(AngleP * (PI / 180))
        Dim AngleR As Double
        Dim BetaB1 As Double = Atan(Temp_A / Temp_B) * (180 / PI)
        Temp_A = BaseDiameterRackOut * Tan(Beta * (PI / 180))
        Temp_B = PitchDiameterRackOut * Cos(AngleR * (PI / 180))
        Dim BetaB2 As Double = Atan(Temp_A / Temp_B) * (180 / PI)
        AlphaEn1 = Atan(Tan(AngleP * (PI / 180))) * Cos(BetaB1 * (PI / 180)) * (180 / PI)
        AlphaEn2 = Atan(Tan(AngleR * (PI / 180))) * Cos(BetaB2 * (PI / 180)) * (180 / PI)

        'Y_pinion
        Temp_A = 6 * hfa1_mn * Cos(AlphaEn1 * (PI / 180))
        Temp_B = SFn1_mn ^ 2 * Cos(OperatingPressureAngleOut * (PI / 180))
        ' YFa = 6 hFa/m / ((sFn/m)² cos α): hFa/m 1.0, sFn/m 2.0 and 20° give 6 / (4 × 0.94) =
        ' 1.60.
        YFa1 = Temp_A / Temp_B

        'Y_rack
        Temp_A = 6 * hfa2_mn * Cos(AlphaEn2 * (PI / 180))
        Temp_B = SFn2_mn ^ 2 * Cos(OperatingPressureAngleOut * (PI / 180))
        YFa2 = Temp_A / Temp_B

        ' A straight rack reuses the pinion's form factor.
        If cRackType = RackType.RectangularRack Then
            YFa2 = YFa1
        End If

    End Sub


    ''' <summary>
    ''' Yε = 0.25 + 0.75/SAlpha from Cal_ConRatioFactor_Zsigma: 1.6 gives 0.719, and SAlpha 0 gives
    ''' an infinite value.
    ''' </summary>
    Private Sub Cal_ContRatioFactro_Ysigma()

        Y_sigma = 0.25 + (0.75 / (SAlpha))

    End Sub

    ''' <summary>
    ''' Yβ = 1 − Beta_Var × Beta/120 with Beta_Var 0, so Yβ is 1.
    ''' </summary>
    Sub Cal_HelixAngFactor_Ybeta() '------------------------------------------------
        'Purpose: Calculation of helix angle for pinion and rack
        '-----------------------------------------Start----------------------------------
        'Variables Used: Beta,Y_B
        Dim Beta_Var As Double
        Beta_Var = 0.0
        Y_beta = (1 - (Beta_Var * (Beta / 120)))

        'Helix Angle factor
        'ANSI standard is not applicable.(4.2.3)
        '-------------'
    End Sub

    ''' <summary>
    ''' Stress correction factor YSa = (1.2 + 0.13 L) qs^(1/(1.21 + 2.3/L)) with L = sFn/hFa and qs
    ''' = sFn/(2ρF), using the root fillets clamped in GetCalculatedParameters. Only the pinion's qs
    ''' decides the branch: in [1, 8) both gears use the formula, otherwise both are 1. L = 2 and qs
    ''' = 2 give 1.46 × 2^0.424 = 1.96.
    ''' </summary>
    Private Sub Cal_StressCorrFactor_YSa()
        '******************************************************************************
        'Calculation of Calc_eff for pinion from dimensions of form factor Calc_Hfe
        '******************************************************************************

        Dim Calc_eff1 As Double = SFn1_mn / (2 * RootFilletPinionOut)
        ' The rack's qs uses its own chord and fillet; its range is not tested.
        Dim Calc_eff2 As Double = SFn2_mn / (2 * RootFilletRackOut)
        If Calc_eff1 >= 1 And Calc_eff1 < 8 Then
            Dim Calc_Hfe1 As Double = (SFn1_mn / hfa1_mn)
            Dim Calc_Hfe2 As Double = (SFn2_mn / hfa2_mn)

            Dim qsalfa1 As Double = 1 / (1.21 + (2.3 / Calc_Hfe1))
            YSa1 = (1.2 + (0.13 * Calc_Hfe1)) * (Calc_eff1 ^ qsalfa1)

            qsalfa1 = 1 / (1.21 + (2.3 / Calc_Hfe2))
            YSa2 = (1.2 + (0.13 * Calc_Hfe2)) * (Calc_eff2 ^ qsalfa1)
        Else

            YSa1 = 1
            YSa2 = 1
        End If

    End Sub

    ''' <summary>
    ''' Bending face load factor KFβ = KHβ^N with N = B²/(1 + B + B²), where B is the smaller of
    ''' face width over the tooth-height term for pinion and rack. B = 5 gives N = 0.806, and KHβ
    ''' 1.258 becomes 1.203.
    ''' </summary>
    Private Sub Cal_FaceLoadFactor_KFbeta()

        Dim begb1, begb2 As Double
        ' Height terms: (da − db)/2 for the pinion and for external racks, the addendum for
        ' straight racks, (df − db)/2 for internal racks.
        If cRackType = RackType.RectangularRack Then
            begb1 = (TipDiameterPinionOut - BaseDiameterPinionOut) / 2
            begb2 = AddendumOut
        ElseIf cRackType = RackType.CircularRackExternal Then
            begb1 = (TipDiameterPinionOut - BaseDiameterPinionOut) / 2
            begb2 = (TipDiameterRackOut - BaseDiameterRackOut) / 2
        ElseIf cRackType = RackType.CircularRackInternal Then
            begb1 = (TipDiameterPinionOut - BaseDiameterPinionOut) / 2
            begb2 = (RootDiameterRackOut - BaseDiameterRackOut) / 2
        End If


        Dim B_1 As Double

        ' Choosing the smaller ratio gives the smaller exponent, so KFβ stays closer to 1.
        If FaceWidthPinionOut / begb1 > FaceWidthRackOut / begb2 Then
            B_1 = (FaceWidthRackOut / begb2)
        Else
            B_1 = (FaceWidthPinionOut / begb1)
        End If


        KF_beta = (KH_beta ^ (B_1 ^ 2 / (1 + B_1 + B_1 ^ 2)))

    End Sub

    ''' <summary>
    ''' Relative notch sensitivity from YSa per material group: 0.52 YSa + 0.2 for group 0 and the
    ''' 1–26, 30 steels, 0.26 YSa + 0.6 for 27–36, 1 for 41–46; YSa 2 gives 1.24 or 1.12. IDs 19–20
    ''' and unlisted ones keep the previous value, 0 after ClearAllVariables.
    ''' </summary>
    Private Sub Cal_NotchSensitivityFactor_Ydelta()
        'Y_delta and Y_deltarelT
        'Both Lead to same formulae.

        Select Case PinionMaterial
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
                Ydelta_1 = 0.52 * YSa1 + 0.2
            Case 27, 28, 29, 31, 32, 33, 34, 35, 36
                Ydelta_1 = 0.26 * YSa1 + 0.6

            Case 41, 42, 43, 44, 45, 46
                Ydelta_1 = 1

        End Select


        Select Case RackMaterial
            Case 0, 1, 2, 3, 4, 5, 6, 7, 8, 9, 10, 11, 12, 13, 14, 15, 16, 17, 18, 21, 22, 23, 24, 25, 26, 30
                Ydelta_2 = 0.52 * YSa2 + 0.2
            Case 27, 28, 29, 31, 32, 33, 34, 35, 36
                Ydelta_2 = 0.26 * YSa2 + 0.6
            Case 41, 42, 43, 44, 45, 46
                Ydelta_2 = 1

        End Select
    End Sub

    ''' <summary>
    ''' Copies module fields into the result structure of clsRackGearCal. Every numeric copy
    ''' replaces NaN or Infinity with 0, so failed divisions and Acos results appear as zeros;
    ''' factor values pass through regionalObj.FormatNumber with the pattern shown. Zone and form
    ''' factor slots hold ISO-style values for ISO, DIN and JIS and the AGMA geometry factors for
    ''' ANSI. It has to run before ClearAllVariables.
    ''' </summary>
    Private Function GetOutputsAll() As clsRackGearCal.OutStruct

        ' The ratio reported is the one achieved after tooth truncation, not the desired one.
        If Double.IsInfinity(GearRatioOut) OrElse Double.IsNaN(GearRatioOut) Then GetOutputsAll.ActualGearRatioOut = 0 Else GetOutputsAll.ActualGearRatioOut = GearRatioOut
        If Double.IsInfinity(ModuleOut) OrElse Double.IsNaN(ModuleOut) Then GetOutputsAll.ModuleOut = 0 Else GetOutputsAll.ModuleOut = ModuleOut
        If Double.IsInfinity(ContactRatioOut) OrElse Double.IsNaN(ContactRatioOut) Then GetOutputsAll.ContactRatioOut = 0 Else GetOutputsAll.ContactRatioOut = ContactRatioOut
        If Double.IsInfinity(ProductCenterDistanceOut) OrElse Double.IsNaN(ProductCenterDistanceOut) Then GetOutputsAll.ProductCenterDistanceOut = 0 Else GetOutputsAll.ProductCenterDistanceOut = ProductCenterDistanceOut
        If Double.IsInfinity(BaseCircularPitchOut) OrElse Double.IsNaN(BaseCircularPitchOut) Then GetOutputsAll.BaseCircularPitchOut = 0 Else GetOutputsAll.BaseCircularPitchOut = BaseCircularPitchOut

        If Double.IsInfinity(DesignPowerOut) OrElse Double.IsNaN(DesignPowerOut) Then GetOutputsAll.DesignPowerOut = 0 Else GetOutputsAll.DesignPowerOut = DesignPowerOut
        If Double.IsInfinity(TotalUnitCorrectionOut) OrElse Double.IsNaN(TotalUnitCorrectionOut) Then GetOutputsAll.TotalUnitCorrectionOut = 0 Else GetOutputsAll.TotalUnitCorrectionOut = TotalUnitCorrectionOut
        If Double.IsInfinity(OperatingPressureAngleOut) OrElse Double.IsNaN(OperatingPressureAngleOut) Then GetOutputsAll.OperatingPressureAngleOut = 0 Else GetOutputsAll.OperatingPressureAngleOut = OperatingPressureAngleOut
        If Double.IsInfinity(UnitCorrectionRackOut) OrElse Double.IsNaN(UnitCorrectionRackOut) Then GetOutputsAll.UnitCorrectionRackOut = 0 Else GetOutputsAll.UnitCorrectionRackOut = UnitCorrectionRackOut
        If Double.IsInfinity(UnitCorrectionPinionOut) OrElse Double.IsNaN(UnitCorrectionPinionOut) Then GetOutputsAll.UnitCorrectionPinionOut = 0 Else GetOutputsAll.UnitCorrectionPinionOut = UnitCorrectionPinionOut

        If Double.IsInfinity(SpeedRackOut) OrElse Double.IsNaN(SpeedRackOut) Then GetOutputsAll.SpeedRackOut = 0 Else GetOutputsAll.SpeedRackOut = SpeedRackOut
        If Double.IsInfinity(SpeedPinionOut) OrElse Double.IsNaN(SpeedPinionOut) Then GetOutputsAll.SpeedPinionOut = 0 Else GetOutputsAll.SpeedPinionOut = SpeedPinionOut
        If Double.IsInfinity(TorqueRackOut) OrElse Double.IsNaN(TorqueRackOut) Then GetOutputsAll.TorqueRackOut = 0 Else GetOutputsAll.TorqueRackOut = TorqueRackOut
        If Double.IsInfinity(TorquePinionOut) OrElse Double.IsNaN(TorquePinionOut) Then GetOutputsAll.TorquePinionOut = 0 Else GetOutputsAll.TorquePinionOut = TorquePinionOut

        If Double.IsInfinity(NoOfTeethRackOut) OrElse Double.IsNaN(NoOfTeethRackOut) Then GetOutputsAll.NoOfTeethRackOut = 0 Else GetOutputsAll.NoOfTeethRackOut = NoOfTeethRackOut
        If Double.IsInfinity(EffectiveNoOfTeethRackCal) OrElse Double.IsNaN(EffectiveNoOfTeethRackCal) Then GetOutputsAll.EffectiveNoOfTeethRackOut = 0 Else GetOutputsAll.EffectiveNoOfTeethRackOut = EffectiveNoOfTeethRackCal
        If Double.IsInfinity(NoOfTeethPinionOut) OrElse Double.IsNaN(NoOfTeethPinionOut) Then GetOutputsAll.NoOfTeethPinionOut = 0 Else GetOutputsAll.NoOfTeethPinionOut = NoOfTeethPinionOut

        If Double.IsInfinity(FaceWidthPinionOut) OrElse Double.IsNaN(FaceWidthPinionOut) Then GetOutputsAll.FaceWidthPinionOut = 0 Else GetOutputsAll.FaceWidthPinionOut = FaceWidthPinionOut
        If Double.IsInfinity(FaceWidthRackOut) OrElse Double.IsNaN(FaceWidthRackOut) Then GetOutputsAll.FaceWidthRackOut = 0 Else GetOutputsAll.FaceWidthRackOut = FaceWidthRackOut

        If Double.IsInfinity(RevolutionsPinionOut) OrElse Double.IsNaN(RevolutionsPinionOut) Then GetOutputsAll.RevolutionsPinionOut = 0 Else GetOutputsAll.RevolutionsPinionOut = RevolutionsPinionOut

        If Double.IsInfinity(TangentialForceOut) OrElse Double.IsNaN(TangentialForceOut) Then GetOutputsAll.TangentialForceOut = 0 Else GetOutputsAll.TangentialForceOut = TangentialForceOut
        If Double.IsInfinity(RadialForceOut) OrElse Double.IsNaN(RadialForceOut) Then GetOutputsAll.RadialForceOut = 0 Else GetOutputsAll.RadialForceOut = RadialForceOut
        If Double.IsInfinity(NormalForceOut) OrElse Double.IsNaN(NormalForceOut) Then GetOutputsAll.NormalForceOut = 0 Else GetOutputsAll.NormalForceOut = NormalForceOut

        If Double.IsInfinity(CircumferentialVelocityOut) OrElse Double.IsNaN(CircumferentialVelocityOut) Then GetOutputsAll.CircumferentialVelocityOut = 0 Else GetOutputsAll.CircumferentialVelocityOut = CircumferentialVelocityOut
        ' ResonanceSpeedOut takes N_E1, which only the ISO/DIN/JIS dynamic branch sets; for ANSI
        ' it is 0 after the reset.
        If Double.IsInfinity(N_E1) OrElse Double.IsNaN(N_E1) Then GetOutputsAll.ResonanceSpeedOut = 0 Else GetOutputsAll.ResonanceSpeedOut = N_E1

        If Double.IsInfinity(BaseDiameterPinionOut) OrElse Double.IsNaN(BaseDiameterPinionOut) Then GetOutputsAll.BaseDiameterPinionOut = 0 Else GetOutputsAll.BaseDiameterPinionOut = BaseDiameterPinionOut
        If Double.IsInfinity(BaseDiameterRackOut) OrElse Double.IsNaN(BaseDiameterRackOut) Then GetOutputsAll.BaseDiameterRackOut = 0 Else GetOutputsAll.BaseDiameterRackOut = BaseDiameterRackOut
        If Double.IsInfinity(TipDiameterRackOut) OrElse Double.IsNaN(TipDiameterRackOut) Then GetOutputsAll.TipDiameterRackOut = 0 Else GetOutputsAll.TipDiameterRackOut = TipDiameterRackOut
        If Double.IsInfinity(TipDiameterPinionOut) OrElse Double.IsNaN(TipDiameterPinionOut) Then GetOutputsAll.TipDiameterPinionOut = 0 Else GetOutputsAll.TipDiameterPinionOut = TipDiameterPinionOut
        If Double.IsInfinity(PitchDiameterRackOut) OrElse Double.IsNaN(PitchDiameterRackOut) Then GetOutputsAll.PitchDiameterRackOut = 0 Else GetOutputsAll.PitchDiameterRackOut = PitchDiameterRackOut
        If Double.IsInfinity(PitchDiameterPinionOut) OrElse Double.IsNaN(PitchDiameterPinionOut) Then GetOutputsAll.PitchDiameterPinionOut = 0 Else GetOutputsAll.PitchDiameterPinionOut = PitchDiameterPinionOut
        If Double.IsInfinity(RootDiameterRackOut) OrElse Double.IsNaN(RootDiameterRackOut) Then GetOutputsAll.RootDiameterRackOut = 0 Else GetOutputsAll.RootDiameterRackOut = RootDiameterRackOut
        If Double.IsInfinity(RootDiameterPinionOut) OrElse Double.IsNaN(RootDiameterPinionOut) Then GetOutputsAll.RootDiameterPinionOut = 0 Else GetOutputsAll.RootDiameterPinionOut = RootDiameterPinionOut
        If Double.IsInfinity(WorkingPitchDiameterRackOut) OrElse Double.IsNaN(WorkingPitchDiameterRackOut) Then GetOutputsAll.WorkingPitchDiameterRackOut = 0 Else GetOutputsAll.WorkingPitchDiameterRackOut = WorkingPitchDiameterRackOut
        If Double.IsInfinity(WorkingPitchDiameterPinionOut) OrElse Double.IsNaN(WorkingPitchDiameterPinionOut) Then GetOutputsAll.WorkingPitchDiameterPinionOut = 0 Else GetOutputsAll.WorkingPitchDiameterPinionOut = WorkingPitchDiameterPinionOut

        If Double.IsInfinity(RootFilletPinionOut) OrElse Double.IsNaN(RootFilletPinionOut) Then GetOutputsAll.RootFilletPinionOut = 0 Else GetOutputsAll.RootFilletPinionOut = RootFilletPinionOut
        If Double.IsInfinity(RootFilletRackOut) OrElse Double.IsNaN(RootFilletRackOut) Then GetOutputsAll.RootFilletRackOut = 0 Else GetOutputsAll.RootFilletRackOut = RootFilletRackOut

        If Double.IsInfinity(ToothThicknessRackOut) OrElse Double.IsNaN(ToothThicknessRackOut) Then GetOutputsAll.ToothThicknessRackOut = 0 Else GetOutputsAll.ToothThicknessRackOut = ToothThicknessRackOut
        If Double.IsInfinity(ToothThicknessPinionOut) OrElse Double.IsNaN(ToothThicknessPinionOut) Then GetOutputsAll.ToothThicknessPinionOut = 0 Else GetOutputsAll.ToothThicknessPinionOut = ToothThicknessPinionOut
        If Double.IsInfinity(CircularPitchPinionOut) OrElse Double.IsNaN(CircularPitchPinionOut) Then GetOutputsAll.CircularPitchPinionOut = 0 Else GetOutputsAll.CircularPitchPinionOut = CircularPitchPinionOut

        If Double.IsInfinity(RackSectorAngleRackOut) OrElse Double.IsNaN(RackSectorAngleRackOut) Then GetOutputsAll.RackSectorAngleRackOut = 0 Else GetOutputsAll.RackSectorAngleRackOut = RackSectorAngleRackOut
        If Double.IsInfinity(RectangularRackLengthRackOut) OrElse Double.IsNaN(RectangularRackLengthRackOut) Then GetOutputsAll.RectangularRackLengthRackOut = 0 Else GetOutputsAll.RectangularRackLengthRackOut = RectangularRackLengthRackOut
        If Double.IsInfinity(AddendumOut) OrElse Double.IsNaN(AddendumOut) Then GetOutputsAll.AddendumOut = 0 Else GetOutputsAll.AddendumOut = AddendumOut
        If Double.IsInfinity(DedendumOut) OrElse Double.IsNaN(DedendumOut) Then GetOutputsAll.DedendumOut = 0 Else GetOutputsAll.DedendumOut = DedendumOut
        If Double.IsInfinity(ToothHeightOut) OrElse Double.IsNaN(ToothHeightOut) Then GetOutputsAll.ToothHeightOut = 0 Else GetOutputsAll.ToothHeightOut = ToothHeightOut

        If Double.IsInfinity(regionalObj.FormatNumber(KH_beta, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KH_beta, "0.0000")) Then GetOutputsAll.txtFaceLoadFact1 = 0 Else GetOutputsAll.txtFaceLoadFact1 = regionalObj.FormatNumber(KH_beta, "0.0000")
        If Double.IsInfinity(regionalObj.FormatNumber(KF_beta, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KF_beta, "0.0000")) Then GetOutputsAll.txtFaceLoadFact2 = 0 Else GetOutputsAll.txtFaceLoadFact2 = regionalObj.FormatNumber(KF_beta, "0.0000")
        ' The single KV fills both dynamic factor slots, as pinion and rack share it.
        If Double.IsInfinity(regionalObj.FormatNumber(KV, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KV, "0.0000")) Then GetOutputsAll.txtDynaFact1 = 0 Else GetOutputsAll.txtDynaFact1 = regionalObj.FormatNumber(KV, "0.0000")
        If Double.IsInfinity(regionalObj.FormatNumber(KV, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KV, "0.0000")) Then GetOutputsAll.txtDynaFact2 = 0 Else GetOutputsAll.txtDynaFact2 = regionalObj.FormatNumber(KV, "0.0000")

        If Double.IsInfinity(regionalObj.FormatNumber(ZE, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZE, "0.0000")) Then GetOutputsAll.txtFactEle = 0 Else GetOutputsAll.txtFactEle = regionalObj.FormatNumber(ZE, "0.0000")
        If Double.IsInfinity(regionalObj.FormatNumber(ZW1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZW1, "0.0000")) Then GetOutputsAll.txtFactWorkHard = 0 Else GetOutputsAll.txtFactWorkHard = regionalObj.FormatNumber(ZW1, "0.0000")
        If Double.IsInfinity(regionalObj.FormatNumber(ZNT1, "0.000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZNT1, "0.000")) Then GetOutputsAll.txtFactCLife1 = 0 Else GetOutputsAll.txtFactCLife1 = regionalObj.FormatNumber(ZNT1, "0.000")
        If Double.IsInfinity(regionalObj.FormatNumber(ZNT2, "0.000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZNT2, "0.000")) Then GetOutputsAll.txtFactCLife2 = 0 Else GetOutputsAll.txtFactCLife2 = regionalObj.FormatNumber(ZNT2, "0.000")
        If Double.IsInfinity(regionalObj.FormatNumber(YNT_1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YNT_1, "0.0000")) Then GetOutputsAll.txtFactBLife1 = 0 Else GetOutputsAll.txtFactBLife1 = regionalObj.FormatNumber(YNT_1, "0.0000")
        If Double.IsInfinity(regionalObj.FormatNumber(YNT_2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YNT_2, "0.0000")) Then GetOutputsAll.txtFactBLife2 = 0 Else GetOutputsAll.txtFactBLife2 = regionalObj.FormatNumber(YNT_2, "0.0000")

        If cStdchoosen = Standards.ISO Or cStdchoosen = Standards.DIN Or cStdchoosen = Standards.JIS Then

            If Double.IsInfinity(regionalObj.FormatNumber(ZH, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZH, "0.0000")) Then GetOutputsAll.txtFactZone = 0 Else GetOutputsAll.txtFactZone = regionalObj.FormatNumber(ZH, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Z_sigma, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Z_sigma, "0.0000")) Then GetOutputsAll.txtFactCRF = 0 Else GetOutputsAll.txtFactCRF = regionalObj.FormatNumber(Z_sigma, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Zlub1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Zlub1, "0.0000")) Then GetOutputsAll.txtFactLubri = 0 Else GetOutputsAll.txtFactLubri = regionalObj.FormatNumber(Zlub1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Zlub2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Zlub2, "0.0000")) Then GetOutputsAll.txtFactLubri2 = 0 Else GetOutputsAll.txtFactLubri2 = regionalObj.FormatNumber(Zlub2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(zv1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(zv1, "0.0000")) Then GetOutputsAll.txtFactVelocity = 0 Else GetOutputsAll.txtFactVelocity = regionalObj.FormatNumber(zv1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(ZS1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZS1, "0.0000")) Then GetOutputsAll.txtFactSize1 = 0 Else GetOutputsAll.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(ZS2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZS2, "0.0000")) Then GetOutputsAll.txtFactSize2 = 0 Else GetOutputsAll.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Ydelta_1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Ydelta_1, "0.0000")) Then GetOutputsAll.txtFactBNSF1 = 0 Else GetOutputsAll.txtFactBNSF1 = regionalObj.FormatNumber(Ydelta_1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Ydelta_2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Ydelta_2, "0.0000")) Then GetOutputsAll.txtFactBNSF2 = 0 Else GetOutputsAll.txtFactBNSF2 = regionalObj.FormatNumber(Ydelta_2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(KH_alpha, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KH_alpha, "0.0000")) Then GetOutputsAll.txtTransLoadFact1 = 0 Else GetOutputsAll.txtTransLoadFact1 = regionalObj.FormatNumber(KH_alpha, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(KF_alpha, "0.000")) OrElse Double.IsNaN(regionalObj.FormatNumber(KF_alpha, "0.000")) Then GetOutputsAll.txtTransLoadFact2 = 0 Else GetOutputsAll.txtTransLoadFact2 = regionalObj.FormatNumber(KF_alpha, "0.000")

            If Double.IsInfinity(regionalObj.FormatNumber(YFa1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YFa1, "0.0000")) Then GetOutputsAll.txtFactBForm1 = 0 Else GetOutputsAll.txtFactBForm1 = regionalObj.FormatNumber(YFa1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(YFa2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YFa2, "0.0000")) Then GetOutputsAll.txtFactBForm2 = 0 Else GetOutputsAll.txtFactBForm2 = regionalObj.FormatNumber(YFa2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(YSa1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YSa1, "0.0000")) Then GetOutputsAll.txtFactBSCF1 = 0 Else GetOutputsAll.txtFactBSCF1 = regionalObj.FormatNumber(YSa1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(YSa2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YSa2, "0.0000")) Then GetOutputsAll.txtFactBSCF2 = 0 Else GetOutputsAll.txtFactBSCF2 = regionalObj.FormatNumber(YSa2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Y_beta, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Y_beta, "0.0000")) Then GetOutputsAll.txtFactBHelixAng = 0 Else GetOutputsAll.txtFactBHelixAng = regionalObj.FormatNumber(Y_beta, "0.0000")

            If Double.IsInfinity(regionalObj.FormatNumber(Y_sigma, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Y_sigma, "0.0000")) Then GetOutputsAll.txtFactBCR = 0 Else GetOutputsAll.txtFactBCR = regionalObj.FormatNumber(Y_sigma, "0.0000")

            ' Deviation and misalignment values are divided by 1000 before output.
            If Double.IsInfinity(FH_beta / 1000) OrElse Double.IsNaN(FH_beta / 1000) Then GetOutputsAll.txtHelixSlopeDeviation = 0 Else GetOutputsAll.txtHelixSlopeDeviation = FH_beta / 1000
            If Double.IsInfinity(F_bx / 1000) OrElse Double.IsNaN(F_bx / 1000) Then GetOutputsAll.txtMisalignmentBefore = 0 Else GetOutputsAll.txtMisalignmentBefore = F_bx / 1000
            If Double.IsInfinity(F_by / 1000) OrElse Double.IsNaN(F_by / 1000) Then GetOutputsAll.txtMisalignmentAfter = 0 Else GetOutputsAll.txtMisalignmentAfter = F_by / 1000
            If Double.IsInfinity(fptP / 1000) OrElse Double.IsNaN(fptP / 1000) Then GetOutputsAll.txtAxialPitchDeviationP = 0 Else GetOutputsAll.txtAxialPitchDeviationP = fptP / 1000
            If Double.IsInfinity(fptG / 1000) OrElse Double.IsNaN(fptG / 1000) Then GetOutputsAll.txtAxialPitchDeviationG = 0 Else GetOutputsAll.txtAxialPitchDeviationG = fptG / 1000
            If Double.IsInfinity(fpbP / 1000) OrElse Double.IsNaN(fpbP / 1000) Then GetOutputsAll.txtBasePitchDeviationP = 0 Else GetOutputsAll.txtBasePitchDeviationP = fpbP / 1000
            If Double.IsInfinity(fpbG / 1000) OrElse Double.IsNaN(fpbG / 1000) Then GetOutputsAll.txtBasePitchDeviationG = 0 Else GetOutputsAll.txtBasePitchDeviationG = fpbG / 1000


            If Double.IsInfinity(regionalObj.FormatNumber(Z_beta, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Z_beta, "0.0000")) Then GetOutputsAll.txtFactHelixAng = 0 Else GetOutputsAll.txtFactHelixAng = regionalObj.FormatNumber(Z_beta, "0.0000")

            If Double.IsInfinity(regionalObj.FormatNumber(YX1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YX1, "0.0000")) Then GetOutputsAll.txtFactBSize1 = 0 Else GetOutputsAll.txtFactBSize1 = regionalObj.FormatNumber(YX1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(YX2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(YX2, "0.0000")) Then GetOutputsAll.txtFactBSize2 = 0 Else GetOutputsAll.txtFactBSize2 = regionalObj.FormatNumber(YX2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(ZS1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZS1, "0.0000")) Then GetOutputsAll.txtFactSize1 = 0 Else GetOutputsAll.txtFactSize1 = regionalObj.FormatNumber(ZS1, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(ZS2, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZS2, "0.0000")) Then GetOutputsAll.txtFactSize2 = 0 Else GetOutputsAll.txtFactSize2 = regionalObj.FormatNumber(ZS2, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(ZR1, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(ZR1, "0.0000")) Then GetOutputsAll.txtFactRoughness = 0 Else GetOutputsAll.txtFactRoughness = regionalObj.FormatNumber(ZR1, "0.0000")

        ElseIf cStdchoosen = Standards.ANSI Then
            If Double.IsInfinity(regionalObj.FormatNumber(Z_Geo, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Z_Geo, "0.0000")) Then GetOutputsAll.txtFactZone = 0 Else GetOutputsAll.txtFactZone = regionalObj.FormatNumber(Z_Geo, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Y_J, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Y_J, "0.0000")) Then GetOutputsAll.txtFactBForm1 = 0 Else GetOutputsAll.txtFactBForm1 = regionalObj.FormatNumber(Y_J, "0.0000")
            If Double.IsInfinity(regionalObj.FormatNumber(Y_J, "0.0000")) OrElse Double.IsNaN(regionalObj.FormatNumber(Y_J, "0.0000")) Then GetOutputsAll.txtFactBForm2 = 0 Else GetOutputsAll.txtFactBForm2 = regionalObj.FormatNumber(Y_J, "0.0000")


        End If

        'Output variable regional settings changed.
        If Double.IsInfinity(regionalObj.FormatNumber(Sigma_FP1, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(Sigma_FP1, "0.00")) Then GetOutputsAll.AllowableBendingStressPinionOut = 0 Else GetOutputsAll.AllowableBendingStressPinionOut = regionalObj.FormatNumber(Sigma_FP1, "0.00")
        ' The allowable stress slots receive Sigma_FP and sigma_HP; in the ANSI branches these
        ' fields hold the computed stresses.
        If Double.IsInfinity(regionalObj.FormatNumber(Sigma_FP2, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(Sigma_FP2, "0.00")) Then GetOutputsAll.AllowableBendingStressRackOut = 0 Else GetOutputsAll.AllowableBendingStressRackOut = regionalObj.FormatNumber(Sigma_FP2, "0.00")
        If Double.IsInfinity(regionalObj.FormatNumber(sigma_HP1, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(sigma_HP1, "0.00")) Then GetOutputsAll.AllowablePittingStressPinionOut = 0 Else GetOutputsAll.AllowablePittingStressPinionOut = regionalObj.FormatNumber(sigma_HP1, "0.00")
        If Double.IsInfinity(regionalObj.FormatNumber(sigma_HP2, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(sigma_HP2, "0.00")) Then GetOutputsAll.AllowablePittingStressRackOut = 0 Else GetOutputsAll.AllowablePittingStressRackOut = regionalObj.FormatNumber(sigma_HP2, "0.00")

        If Double.IsInfinity(regionalObj.FormatNumber(FS_Pinbend, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(FS_Pinbend, "0.00")) Then GetOutputsAll.SaftyFactorInBendingPinionOut = 0 Else GetOutputsAll.SaftyFactorInBendingPinionOut = regionalObj.FormatNumber(FS_Pinbend, "0.00")
        If Double.IsInfinity(regionalObj.FormatNumber(FS_Gearbend, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(FS_Gearbend, "0.00")) Then GetOutputsAll.SaftyFactorInBendingRackOut = 0 Else GetOutputsAll.SaftyFactorInBendingRackOut = regionalObj.FormatNumber(FS_Gearbend, "0.00")
        If Double.IsInfinity(regionalObj.FormatNumber(FS_PinPit, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(FS_PinPit, "0.00")) Then GetOutputsAll.SaftyFactorInPittingPinionOut = 0 Else GetOutputsAll.SaftyFactorInPittingPinionOut = regionalObj.FormatNumber(FS_PinPit, "0.00")
        If Double.IsInfinity(regionalObj.FormatNumber(FS_gearPit, "0.00")) OrElse Double.IsNaN(regionalObj.FormatNumber(FS_gearPit, "0.00")) Then GetOutputsAll.SaftyFactorInPittingRackOut = 0 Else GetOutputsAll.SaftyFactorInPittingRackOut = regionalObj.FormatNumber(FS_gearPit, "0.00")

        ' False if any geometry, strength or bore check failed, or if strength was never rated.
        GetOutputsAll.StrengthValidationOut = StrengthValidationOut


        ' When nothing failed this is the value left by ClearAllVariables, which is Nothing from
        ' the second call on.
        GetOutputsAll.FailureReasonNumbersOut = FailureString
        GetOutputsAll.EffectiveNoOfTeethRackOut = EffectiveNoOfTeethRackCal
        GetOutputsAll.CalculationsPerformedOut = CalculationsPerformedOut
        GetOutputsAll.IsGeometryCorrect = IsGeometryCorrect

    End Function

    ''' <summary>
    ''' Puts every module field back to zero, False or Nothing after each call, so a run never sees
    ''' factors, deviations or failure codes from the previous one. IsGeometryCorrect ends False and
    ''' FailureString Nothing; Main_RackCalculations sets the flag back to True, and string
    ''' concatenation treats Nothing as empty.
    ''' </summary>
    Private Sub ClearAllVariables()


        CenterDistanceCal = 0
        EffectiveNoOfTeethRackCal = 0
        LengthOfContact = 0
        InvOperatingPressureAngleCal = 0
        InvPressureAngleCal = 0
        CenterDistanceBeforePushingCal = 0
        AllowedTangentialForcePinionCal = 0
        LewisFormFactorCal = 0

        Var_1 = 0
        Var_2 = 0

        Alpha_wt = 0
        SAlpha = 0
        SAlpha_n = 0
        Beta = 0
        inv_Alpha_n = 0
        inv_Alpha_w = 0
        cTangentialForce = 0

        RackMaterial = 0
        PinionMaterial = 0

        Sigma_Hlim1 = 0            '1-ANSI 2-DIN3974 3-ISO6336(MQ) 4-ISO6336(ME) 5-ISO6336(MX)
        Sigma_Hlim2 = 0
        Sigma_Flim1 = 0
        Sigma_Flim2 = 0


        Sigma_HO1 = 0             'When ZH ZE Z_sigma==1
        Sigma_H1 = 0
        sigma_HP1 = 0
        Sigma_HO2 = 0             'When ZH ZE Z_sigma==1
        Sigma_H2 = 0
        sigma_HP2 = 0

        Sigma_F1 = 0
        Sigma_F2 = 0
        Sigma_FO1 = 0
        Sigma_FO2 = 0
        Sigma_FP1 = 0
        Sigma_FP2 = 0

        KA = 0
        KV = 0
        KH_alpha = 0
        KH_beta = 0
        ZH = 0
        ZE = 0
        Z_sigma = 0
        Z_beta = 0
        ZNT1 = 0
        ZNT2 = 0
        Zlub1 = 0
        Zlub2 = 0
        Czl1 = 0
        Czl2 = 0
        v50 = 0                   '50µm 
        zv1 = 0
        zv2 = 0
        Czv1 = 0
        Czv2 = 0
        ZW1 = 0
        ZW2 = 0
        HB1 = 0
        HB2 = 0
        ZS1 = 0
        ZS2 = 0
        ZR1 = 0
        ZR2 = 0
        Levis_F1 = 0
        Levis_F2 = 0
        Mu1 = 0
        Mu2 = 0
        CV = 0

        FS_PinPit = 0
        FS_gearPit = 0
        FS_PinPit_last = Nothing
        FS_gearPit_last = Nothing
        Flag_Pitting = 0
        Flag_Bend = 0
        Y_theta = 0
        Y_Z = 0
        K_o = 0
        K_s1 = 0
        K_s2 = 0
        Z_Geo = 0
        d_w1 = 0
        K_B = 0
        Y_J = 0

        FS_Pinbend = 0 'Pinion Bending Safty Factor
        FS_Gearbend = 0

        FS_Pinbend_last = 0
        FS_Gearbend_last = 0
        KF_alpha = 0
        KF_beta = 0
        YNT_1 = 0
        YNT_2 = 0

        YFa1 = 0
        YFa2 = 0
        SFn1_mn = 0
        SFn2_mn = 0
        hfa1_mn = 0
        hfa2_mn = 0


        YSa1 = 0
        YSa2 = 0
        Ydelta_1 = 0
        Ydelta_2 = 0
        YX1 = 0
        YX2 = 0

        YR = 0
        YK1 = 0
        YK2 = 0

        La1 = 0 'Load application point
        La2 = 0
        qn1 = 0
        qn2 = 0
        Y_sigma = 0
        Y_beta = 0

        Yn1 = 0
        Yn2 = 0
        YR1 = 0
        YR2 = 0
        YS1 = 0
        YS2 = 0

        C_Gama = 0
        C_dash = 0
        Y_p = 0
        Y_alpha = 0
        Y_alpha1 = 0
        Y_alpha2 = 0
        N_E1 = 0
        v = 0

        ' f,g Errors for Rectangular Rack
        fptP = 0
        fpbP = 0
        fptG = 0
        fpbG = 0
        F_bx = 0
        F_by = 0
        FH_beta = 0
        GearAccuracy = 0
        RefDiaRange = 0
        ModuleRange = 0
        FaceWidthRange = 0


        Str_flag = 0

        FailureNumber = 0
        FailureString = Nothing

        'Geometric Outputs
        GearRatioOut = 0
        ModuleOut = 0
        ContactRatioOut = 0
        ProductCenterDistanceOut = 0
        BaseCircularPitchOut = 0

        'Performance Rating
        DesignPowerOut = 0
        TotalUnitCorrectionOut = 0
        OperatingPressureAngleOut = 0
        UnitCorrectionRackOut = 0
        UnitCorrectionPinionOut = 0
        SpeedRackOut = 0
        SpeedPinionOut = 0
        TorqueRackOut = 0
        TorquePinionOut = 0
        NoOfTeethRackOut = 0
        NoOfTeethPinionOut = 0
        FaceWidthPinionOut = 0
        FaceWidthRackOut = 0
        RevolutionsPinionOut = 0
        AllowableBendingStressOut = 0
        SaftyFactorInBendingOut = 0
        AllowablePittingStressOut = 0
        SaftyFactorInPitting = 0
        TangentialForceOut = 0
        RadialForceOut = 0
        NormalForceOut = 0
        CircumferentialVelocityOut = 0
        ResonanceSpeedOut = 0

        'Rack And Pinion Dimensions
        BaseDiameterRackOut = 0
        BaseDiameterPinionOut = 0
        TipDiameterRackOut = 0
        TipDiameterPinionOut = 0
        PitchDiameterRackOut = 0
        PitchDiameterPinionOut = 0
        RootDiameterRackOut = 0
        RootDiameterPinionOut = 0
        WorkingPitchDiameterRackOut = 0
        WorkingPitchDiameterPinionOut = 0
        ToothThicknessRackOut = 0
        ToothThicknessPinionOut = 0
        RootFilletRackOut = 0
        RootFilletPinionOut = 0
        MaxCalRootRadius = 0
        RackSectorAngleRackOut = 0
        RectangularRackLengthRackOut = 0
        AddendumOut = 0
        DedendumOut = 0
        ToothHeightOut = 0
        CircularPitchPinionOut = 0

        'Success or Failure 
        StrengthValidationOut = False
        CalculationsPerformedOut = False
        IsGeometryCorrect = False

    End Sub

End Module
