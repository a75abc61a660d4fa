''' <summary>
''' Bundles spur gear calculation inputs and results into two structures and hands the work to the
''' PriteRa.SpurGearAdv_Cal module. A caller fills a Struct_SpurGearInputs with selection flags,
''' numeric entries and label strings, and passes it by value to Advanced_Calculate.
''' Advanced_Calculate returns the Struct_SpurGearOutPuts built by SpurGearAdv_Cal.A_CALCULATE. The
''' class declares no fields of its own, so between calls it keeps no state. Anything that persists
''' lives in the calculation module, and CLEAR_ALL_VAR_InCalModule reaches it through
''' SpurGearAdv_Cal.CLEAR_ALL_VAR.
''' </summary>
Public Class clsSpurGearC

    ''' <summary>
    ''' Structure for  Spur Gear Advanced Inputs
    ''' </summary>
    ''' <remarks></remarks>
    Structure Struct_SpurGearInputs
        'GEOMFRY PARAMETER SECTION
        Dim TG As Short       'Teeth Required
        Dim CG As Short       'Center Distance Required
        Dim SC As Short       'Gear Ratio Specified
        Dim RCD As Short      'Center Distance Specified.and rest  e = 5 paras, so 6
        'LOAD SECTION
        Dim LC As Short       '"Load Given
        Dim DC As Short
        'Starting Calculation
        Dim SC2 As Short
        Dim FV_Renamed As Short
        Dim AC As Short
        'TAB CONTROL
        Dim stdChoosen As Double
        ''' <summary>
        ''' The cbo and txt fields carry numeric values named after form controls, and every one is
        ''' a Double. Counts such as cboTeeth1 and cboTeeth2 and selections such as cboSpecification
        ''' therefore travel as floating-point numbers, and nothing in this structure rounds them to
        ''' whole values.
        ''' </summary>
        Dim cboHelixAng As Double    'current values for modify.
        Dim cboGearRatio As Double
        Dim cboDGearRatio As Double
        Dim cboTanAng As Double
        Dim cboCentDist As Double
        Dim cboTeeth2 As Double
        Dim cboTeeth1 As Double
        Dim cboModule As Double
        Dim cboSpecification As Double
        Dim txtMountingHoleP As Double
        Dim txtMountingHoleG As Double
        Dim txtSpeed1 As Double
        Dim txtPower As Double
        Dim txtTorque As Double
        ''' <summary>
        ''' txtDurabiliy and txtDurability further down are two separate fields. A value written to
        ''' one is not visible through the other, so a caller filling the structure has to decide
        ''' which of the two to set.
        ''' </summary>
        Dim txtDurabiliy As Double
        Dim txtEfficiency As Double
        ''' <summary>
        ''' txtUnitCorrTot, txtUnitCorr1 and txtUnitCorr2 also appear in Struct_SpurGearOutPuts. The
        ''' inputs are passed by value, so any correction computed by the calculation reaches the
        ''' caller only through the output copies.
        ''' </summary>
        Dim txtUnitCorrTot As Double
        Dim txtUnitCorr1 As Double
        Dim txtUnitCorr2 As Double
        ''' <summary>
        ''' txtAGearRatio1 is likewise declared again in the output structure, and the two copies
        ''' are independent of each other.
        ''' </summary>
        Dim txtAGearRatio1 As Double
        Dim txtFaceW1 As Double
        Dim txtFaceW2 As Double
        Dim txtEffFaceWidth As Double
        Dim txtMV1 As Double
        Dim txtMV2 As Double
        Dim txtContFatLimt1 As Double
        Dim txtContFatLimt2 As Double
        Dim txtBendFatLimt1 As Double
        Dim txtBendFatLimt2 As Double
        Dim txtModElasticityP As Double
        Dim txtModElasticityG As Double
        Dim txtMatDensityP As Double
        Dim txtMatDensityG As Double
        Dim txtApplFact As Double
        Dim txtDurability As Double
        Dim txtABS1 As Double
        Dim txtABS2 As Double
        Dim txtACS1 As Double
        Dim txtACS2 As Double

        'OUT PUT CONTROL
        Dim cmdGear1 As Boolean       'Gear 1 details
        Dim cmdGear2 As Boolean       'Gear 2 detials
        ''' <summary>
        ''' txtPower1 and txtTorque1 are separate from txtPower and txtTorque above. The structure
        ''' does not link the pairs, so setting one does not fill the other.
        ''' </summary>
        Dim txtPower1 As Double
        Dim txtTorque1 As Double
        'Property Declaration for Spur Gear K_Dash in Bending
        Dim K_dash As Double
        'Property Declaration for Spur Gear Bearing Span
        Dim Brg_span As Double
        'Property Declaration for Spur Gear Tooth Thickness
        Dim Tooth_thk As Double
        'Property Declaration for Spur Gear RootRad For StrengthPitting
        Dim RootRad As Double
        'YR
        Dim YR1 As Double
        Dim YR2 As Double
        'YX
        Dim YX1 As Double
        Dim YX2 As Double
        'Property Deceleration For Contact Factor (ZS)
        Dim ZS1 As Double
        Dim ZS2 As Double

        'Comparing The Material_Cor Factor
        Dim Mat1 As Short
        Dim Mat2 As Short

        'Property Declaration for Applicaton Factor
        Dim App_Factor As Double
        'Property Declaration for RimThickness
        Dim Rim_thk As Double
        'Property Declaration for BackLash Calculation
        Dim BacklashCal As Boolean
        'Property Declaration for Teeth Type
        Dim TeethType As Short
        ''' <summary>
        ''' In a freshly declared structure, LastCommandLoad, BacklashCal and every other Boolean
        ''' start as False. Numeric fields start at 0 and the label strings below start as Nothing
        ''' until the caller assigns them.
        ''' </summary>
        Dim LastCommandLoad As Boolean


        'Declaration of   Resource Strings 
        'STR_Add_Conclu;
        Public lblAC_FinalizeOutputResults As String
        'STR_Add_Param;
        Public lblAC_AppendOutputParameters As String
        'STR_NoTpinion;
        Public lblAC_NoOfTeethOnPinion As String
        'STR_NoTGear;
        Public lblAC_NoOfTeethOnGear As String
        'STR_Module;
        Public lblAC_Module As String
        'STR_CentDist;
        Public lblAC_CenterDistance As String
        'STR_Helix;
        Public lblAC_HelixAngle As String
        'STR_Pressure;
        Public lblAC_PressureAngle As String
        'STR_Correction;
        Public lblAC_TeethTypes As String
        'STR_NA1;
        Public lblAC_NA As String
        'STR_Stubbed;
        Public lblAC_StubbedGear As String
        'STR_Long;
        Public lblAC_LongGear As String
        'STR_Corseletion;
        Public lblAC_CorrectionMethods As String
        'STR_PRIX;
        Public lblAC_X1asinput As String
        'STR_Proprotionate;
        Public lblAC_ProportionatewithSizes As String
        'STR_Percent;
        Public lblAC_Percentage As String
        'STR_TotalCorrection;
        Public lblAC_TotalCorrection As String

        'STR_CX1;
        Public lblAC_X1 As String
        'STR_CX2;
        Public lblAC_X2 As String
        'STR_Backlash;
        Public lblAC_BacklashCalculations As String
        'STR_CX12;
        Public lblAC_X1Eqlto0 As String
        'STR_SetX12;
        Public lblAC_SetX1 As String
        'STR_Apply;
        Public lblAC_Apply As String

    End Structure

    ''' <summary>
    ''' Returned by Advanced_Calculate. It holds its own copies of several names that also appear in
    ''' the inputs, such as cboModule, cboCentDist, cboTeeth1, cboTeeth2 and cboHelixAng. These
    ''' copies are filled separately from the input structure, alongside derived geometry, load
    ''' factors, forces and failure data.
    ''' </summary>
    Structure Struct_SpurGearOutPuts
        Dim txtPowerP As Double
        Dim txtTorqueP As Double
        Dim txtSpeedP As Double
        Dim txtPowerG As Double
        Dim txtTorqueG As Double
        Dim txtSpeedG As Double
        Dim cboModule As Double
        'In Dropdown
        Dim cboCentDist As Double
        Dim cboTeeth2 As Double
        Dim cboTeeth1 As Double
        Dim cboHelixAng As Double
        Dim txtTanPreAng As Double
        Dim txtBaseHelixPreAng As Double
        Dim txtTanMod As Double
        Dim txtCirPitch As Double
        Dim txtTanCirPitch As Double
        Dim txtBaseCirPitch As Double
        Dim txtAGearRatio2 As Double
        Dim txtAGearRatio1 As Double
        Dim txtStrCheck As Boolean
        Dim txtAllLoad1 As Double
        Dim txtAllLoad2 As Double
        Dim txtStrFact1 As Double
        Dim txtStrFact2 As Double
        Dim txtContactRatio As Double
        Dim txtUnitCorrTot As Double
        Dim txtUnitCorr1 As Double
        Dim txtUnitCorr2 As Double
        Dim txtOprPreAng As Double
        Dim txtTanOprPreAng As Double
        Dim txtPrCentDist As Double
        Dim txtFaceWR1 As Double
        Dim txtFaceWR2 As Double
        Dim txtFaceW1 As Double
        Dim txtFaceW2 As Double
        Dim txtNumOfTeeth As Double
        Dim txtMV1 As Double
        Dim txtMV2 As Double
        Dim txtMV1_Contact As Double
        Dim txtMV2_contact As Double
        ''' <summary>
        ''' Fields ending in 1 and 2 come in pairs, one value for each member of the gear pair, for
        ''' example lblRootDia1 and lblRootDia2. Code that reads or displays them must keep the
        ''' suffixes matched.
        ''' </summary>
        Dim lblRootDia1 As Double
        Dim lblBaseDia1 As Double
        Dim lblPitchDia1 As Double
        Dim lblOuterDia1 As Double
        Dim lblChordLen1 As Double
        Dim lblChordH1 As Double
        Dim lblChordalDimension1 As Double
        Dim txtWorkPD1 As Double
        Dim txtRootFillet1 As Double
        Dim lblRootDia2 As Double
        Dim lblBaseDia2 As Double
        Dim lblPitchDia2 As Double
        Dim lblOuterDia2 As Double
        Dim lblChordLen2 As Double
        Dim lblChordH2 As Double
        Dim lblChordalDimension2 As Double
        Dim txtWorkPD2 As Double
        Dim txtRootFillet2 As Double
        Dim txtToothThickness As Double
        ''' <summary>
        ''' lblPitchDiaP and lblPitchDiaG are declared in addition to lblPitchDia1 and lblPitchDia2.
        ''' They are distinct fields with no tie between them here.
        ''' </summary>
        Dim lblPitchDiaP As Double
        Dim lblPitchDiaG As Double
        Dim txtAllLoadP1 As Double
        Dim txtAllLoadP2 As Double
        Dim txtFactEle As Double
        Dim txtFactZone As Double
        Dim txtFactCRF As Double
        Dim txtFactLubri As Double
        Dim txtFactRoughness As Double
        Dim txtFactVelocity As Double
        Dim txtFactHelixAng As Double
        Dim txtFactSize1 As Double
        Dim txtFactSize2 As Double
        Dim txtFactWorkHard As Double
        Dim txtFactBForm1 As Double
        Dim txtFactBForm2 As Double
        Dim txtFactBSCF1 As Double
        Dim txtFactBSCF2 As Double
        Dim txtFactBHelixAng As Double
        Dim txtFactBCR As Double
        Dim txtFactBLife1 As Double
        Dim txtFactBLife2 As Double
        Dim txtFactCLife1 As Double
        Dim txtFactCLife2 As Double
        Dim txtFactBNSF1 As Double
        Dim txtFactBNSF2 As Double
        Dim txtDynaFact1 As Double
        Dim txtFaceLoadFact1 As Double
        Dim txtTransLoadFact1 As Double
        Dim txtDynaFact2 As Double
        Dim txtFaceLoadFact2 As Double
        Dim txtTransLoadFact2 As Double
        Dim txtHelixSlopeDeviation As Double
        Dim txtMisalignmentBefore As Double
        Dim txtMisalignmentAfter As Double
        Dim txtAxialPitchDeviationP As Double
        Dim txtAxialPitchDeviationG As Double
        Dim txtBasePitchDeviationP As Double
        Dim txtBasePitchDeviationG As Double
        Dim txtTot1 As Double
        Dim txtTot2 As Double
        Dim txtFactRpitting1 As Double
        Dim txtFactRpitting2 As Double
        Dim txtFactRtoothBr1 As Double
        Dim txtFactRtoothBr2 As Double
        Dim txtFactBSize1 As Double
        Dim txtFactBSize2 As Double
        Dim txtFactLubri2 As Double
        Dim txtTanForce As Double
        Dim txtRadForce As Double
        Dim txtAxilForce As Double
        Dim txtNormalForce As Double
        Dim txtCircV As Double
        Dim txtResSpd As Double
        ''' <summary>
        ''' warnMsg and CrashFlag are Short codes, whereas IsGeometryFail is a Boolean.
        ''' FailureString stays Nothing unless the calculation assigns it, so display code should
        ''' handle Nothing as well as empty text.
        ''' </summary>
        Dim warnMsg As Short
        Dim FailureString As String
        'DesignFailure;
        Dim CrashFlag As Short
        Dim IsGeometryFail As Boolean


        'Property For Backlash Calculation
        'X1=0
        Dim BacklashCal As Boolean
        Dim txtTeethType As Short   ' Teeth Type
        Dim txtPinionZm1 As Double ' ZM Step1
        Dim txtPinionZm2 As Double ' ZM Step2
        Dim txtGearZm1 As Double ' ZM Step1
        Dim txtGearZm2 As Double ' ZM Step2
        Dim txtPressureAngle As Double ' Pressure Angle
        Dim txtPinionSm1 As Double ' SM Step1
        Dim txtPinionSm2 As Double ' SM Step2
        Dim txtGearSm1 As Double ' SM Step1
        Dim txtGearSm2 As Double ' SM Step2
        Dim txtNCTH1 As Double 'No Of Teeth To Be Skimmed Pinion
        Dim txtTNOESG1 As Double 'Tooth Thickness Of Each Side Gear Pinion
        Dim txtHOTAOPC1 As Double 'Height Of Tooth Above Operating Pitch Circle Pinion
        Dim txtChordaT1 As Double 'Chordal Thickness
        Dim txtChordalAddendum1 As Double ' Chordal Addendum Pinion
        Dim txtNCTH2 As Double
        Dim txtTNOESG2 As Double
        Dim txtHOTAOPC2 As Double
        Dim txtChordaT2 As Double
        Dim txtChordalAddendum2 As Double

    End Structure

    ''' <summary>
    ''' The inputs argument is a structure passed ByVal, so A_CALCULATE receives a copy and the
    ''' caller's structure is left unchanged.
    ''' </summary>
    Public Function Advanced_Calculate(ByVal inputs As Struct_SpurGearInputs) As Struct_SpurGearOutPuts

        ' Assigning to the function name sets the return value, so the structure from A_CALCULATE
        ' is returned without further processing.
        Advanced_Calculate = PriteRa.SpurGearAdv_Cal.A_CALCULATE(inputs)

    End Function

    ''' <summary>
    ''' This class holds no data, so whatever CLEAR_ALL_VAR resets belongs to the SpurGearAdv_Cal
    ''' module rather than to this instance.
    ''' </summary>
    Public Sub CLEAR_ALL_VAR_InCalModule()
        PriteRa.SpurGearAdv_Cal.CLEAR_ALL_VAR()
    End Sub

End Class
