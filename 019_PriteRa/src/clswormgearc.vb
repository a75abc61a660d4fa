''' <summary>
''' Thin front end over WormGearCal. The class holds no fields, so every result depends only on the
''' arguments of the call.
''' </summary>
Public Class clsWormGearC

    Structure Struct_WormGearInputs
        'Variables/controls for Geometry Parameters
        Dim TG As Short 'Teeth Required
        ''' <summary>
        ''' These geometry and load selections are Short codes and default to 0 when the caller does
        ''' not set them.
        ''' </summary>
        Dim CG As Short 'Center Distance Required
        Dim SC As Short 'Gear Ratio Specified
        Dim RCD As Short 'Center Distance Specified.and rest  e = 5 para, so 6
        'LOAD SECTION
        Dim LC As Short 'Load Given
        Dim DC As Short
        'TAB CONTROL
        Dim SC2 As Short
        Dim FV_Renamed As Short
        ''' <summary>
        ''' stdChoosen is marked as a combo item index but is stored as a Double. A_CALCULATE takes
        ''' its own sstdChoosen as a Short.
        ''' </summary>
        Dim stdChoosen As Double ' combo Item Index
        Dim cboHelixAng As Double
        Dim cboGearRatio As Double   'If E2
        Dim cboDGearRatio As Double  'If F2
        Dim cboTanAng As Double
        Dim cboCentDist As Double
        Dim cboTeeth2 As Double
        Dim cboTeeth1 As Double
        Dim cboModule As Double
        Dim cboSpecification As Double
        Dim txtMountingHoleP As Double 'If E4
        Dim txtMountingHoleG As Double 'If F4
        Dim txtSpeed1 As Double        'Worm Speed
        Dim txtPower As Double         'Input Power
        Dim txtTorque As Double        'Worm Input Torque
        Dim txtDurabiliy As Double
        Dim txtEfficiency As Double
        Dim txtUnitCorrTot As Double
        Dim txtUnitCorr1 As Double
        Dim txtUnitCorr2 As Double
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
        Dim cmdGear1 As Boolean 'Gear 1 details
        Dim cmdGear2 As Boolean 'Gear 2 detials
        Dim txtPower1 As Double
        Dim txtTorque1 As Double
        Dim K_dash As Double
        Dim Brg_span As Double
        Dim Tooth_thk As Double
        Dim RootRad As Double
        Dim YR1 As Double
        Dim YR2 As Double
        Dim YX1 As Double
        Dim YX2 As Double
        Dim ZS1 As Double
        Dim ZS2 As Double
        Dim Mat1 As Short
        Dim Mat2 As Short
        Dim App_Factor As Double
        Dim Rim_thk As Double
    End Structure

    ''' <summary>
    ''' In a new instance every member is 0, False or Nothing until the calculation assigns it, so
    ''' FailureString may be Nothing rather than empty.
    ''' </summary>
    Structure Struct_WormGearOutputs
        'Description   : Worm Gear Parameters Structure
        Dim Struct_DesignPower As Double   'Design Power
        Dim Struct_InputPower As Double   'Input Power
        Dim Struct_WormSpeed As Double    'Worm Speed
        Dim Struct_WormTorque As Double   'Worm Torque
        Dim Struct_WormGearSpeed As Double    'Wormgear Speed
        Dim Struct_WormGearTorque As Double   'Wormgear Torque
        Dim Struct_CenterDistance As Double       'Center Distance
        Dim Struct_ActTransmissionRatio As Double       'Actual Transmission Ratio
        Dim Struct_FundTranmissionRatio As Double       'Fundamental Transmission Ratio
        Dim Struct_AxialModule As Double      'Axial Module
        Dim Struct_NormalModule As Double     'Normal Module
        Dim Struct_WormPitchDiameter As Double    'Worm Pitch Diameter
        Dim Struct_WormOutsideDiameter As Double      'Worm Outside Diameter
        Dim Struct_WormThroatDiameter As Double       'Worm Throat Diameter
        Dim Struct_WormRootDiameter As Double     'Worm Root Diameter
        Dim Struct_Wormlength As Double   'Worm length
        Dim Struct_LeadAngleOfWorm As Double      'Lead Angle Of Worm Value
        Dim Struct_LeadOfWorm As Double       'Lead Of Worm
        Dim Struct_WormHelixAngle As Double       'Worm Helix Angle
        Dim Struct_WormAxialPitch As Double       'Worm Axial Pitch
        Dim Struct_WormGearPitchDiameter As Double    'Worm Gear Pitch Diameter
        Dim Struct_WormGearOutsideDiameter As Double      'Worm Gear Outside Diameter
        Dim Struct_WormGearBaseCircleDiameter As Double   'Worm Gear Base Circle Diameter
        Dim Struct_WormGearRootDiameter As Double     'Worm Gear Root Diameter
        Dim Struct_WormGearThroatDiameter As Double       'Worm Gear Throat Diameter
        Dim Struct_WormGearUnitCorrection As Double       'Worm Gear Unit Correction
        Dim Struct_LeadAngleOfWormGear As Double      'Lead Angle Of Worm Gear
        Dim Struct_WormGearHelixAngle As Double       'Worm Gear Helix Angle
        Dim Struct_WormGearWidth As Double        'Worm Gear Width
        Dim Struct_CircumferentialVelocity As Double      'Circumferential Velocity
        Dim Struct_SlidingVelocity As Double      'Sliding Velocity
        Dim Struct_RubbingSpeed As Double     'Rubbing Speed
        Dim Struct_NormalForce As Double      'NormalForce
        Dim Struct_TangetialForce As Double   'Tangetial Force
        Dim Struct_RadialForce As Double      'Radial Force
        Dim Struct_ThrustForce As Double      'Thrust Force
        Dim Struct_SeparatingForce As Double      'SeparatingForce
        ''' <summary>
        ''' The three factors of safety cover pitting, bending and deflection separately. Each needs
        ''' reading on its own.
        ''' </summary>
        Dim Struct_FactorOfSafetyPitting As Double        'Factor Of Safety Pitting
        Dim Struct_FactorOfSafetyBending As Double        'Factor Of Safety Bending
        Dim Struct_FactorOfSafetyDeflection As Double     'Factor Of Safety Deflection
        Dim Struct_WormBendingStress As Double        'WormBending Stress
        Dim Struct_AllowableWormBendingStress As Double       'Allowable Worm Bending Stress
        Dim Struct_WormGearContactStress As Double        'Worm Gear Contact Stress
        Dim Struct_AllowableWormGearContactStress As Double       'Allowable Worm Gear Contact Stress
        Dim Struct_EquivalentLoad As Double       'Equivalent Load
        Dim Struct_WormDeflection As Double       'Worm Deflection
        Dim Struct_AllowableWormDeflection As Double      'Allowable Worm Deflection
        Dim Struct_NormalRatingWear As Double     'Normal Rating Wear
        Dim Struct_NormalRatingStrength As Double     'Normal Rating Strength
        Dim Struct_MinPermissibleTorqueWear As Double     'Minimum Permissible Torque Wear
        Dim Struct_MinPermissibleTorqueStrength As Double     'MinPermissible Torque Strength
        Dim Struct_PowerRatingWormGear As Double      'Power Rating WormGear
        Dim Struct_CoefficientOfFriction As Double      'Coefficient Of Friction
        Dim Struct_EfficiencyWormDriving As Double     'Efficiency Worm Driving
        Dim Struct_EfficiencywormGearDriving As Double    'Efficiency wormGear Driving
        Dim Struct_WormBendingStressFactor As Double      'Worm Bending Stress Factor
        Dim Struct_WormGearBendingStressFactor As Double      'Worm Gear Bending Stress Factor
        Dim Struct_WormSurfaceStressFactor As Double      'Worm Surface Stress Factor
        Dim Struct_WormGearSurfaceStressFactor As Double      'Worm Gear Surface Stress Factor
        Dim Struct_WormSpeedFactorWear As Double      'Worm Speed Factor Wear
        Dim Struct_WormGearSpeedFactorWear As Double      'Worm Gear Speed Factor Wear
        Dim Struct_WormSpeedFactorStrength As Double      'Worm Speed Factor Strength
        Dim Struct_WormGearSpeedFactorStrength As Double      'Worm Gear Speed Factor Strength
        Dim Struct_ZoneFactor As Double       'Zone Factor
        Dim Struct_LocationFactorEquivalentLoad As Double     'Location Factor Equivalent Load
        Dim Struct_TemperatureSafetyFactor As Double      'Temperature Safety Factor
        Dim Struct_TipReliefRadius As Double      'Tip Relief Radius
        Dim Struct_RootReliefRadius As Double     'Root Relief Radius
        Dim Struct_AxialTooththickness As Double      'Axial Tooth thickness
        Dim Struct_NormalToothThickness As Double         'Normal ToothThickness
        Dim Struct_WormAddendum As Double     'Worm Addendum
        Dim Struct_WormDedendum As Double      'Worm Dedendum
        Dim Struct_WormGearAddendum As Double     'WormGear Addendum
        Dim Struct_DepthOfWormThread As Double        'Depth Of Worm Thread
        Dim Struct_RunningClearance As Double         'Running Clearance
        Dim Struct_BendingStressFactor As Double      'Bending Stress Factor
        Dim Struct_GeometryFactor As Double       'Geometry Factor
        Dim Struct_MaterialFactor As Double       'Material Factor
        Dim Struct_RoughnessFactor As Double      'Roughness Factor
        Dim Struct_LubricantFactor As Double      'Lubricant Factor
        Dim Struct_VelocityFactor As Double       'VelocityFactor
        Dim Struct_ContactStressFactor As Double      'Contact Stress Factor
        Dim Struct_OilFactor As Double        'Oil Factor
        Dim Struct_ContactRatioFactor As Double       'Contact Ratio Factor
        Dim Struct_FormFactor As Double       'FormFactor
        Dim Struct_HelixAngleFactor As Double     'HelixAngle Factor
        Dim Struct_LifeFactor As Double       'Life Factor
        ''' <summary>
        ''' Strength check is a Short here, not the Boolean used in the belt outputs. Compare it by
        ''' value.
        ''' </summary>
        Dim Struct_StrengthCheck As Short     'FlagVariable To Store StrengthCheck Value 
        Dim Struct_FailureString As String        'FailureString 
        ''' <summary>
        ''' Geometry failure is a separate Boolean from Struct_StrengthCheck.
        ''' </summary>
        Dim Struct_IsGeometryFail As Boolean      'Bool For Geometry Fail
    End Structure

    ''' <summary>
    ''' Forty-two positional parameters. The first nine are Short flags. The four surface and
    ''' bending stress factors come as adjacent Doubles alternating worm and worm gear, and
    ''' sMaterialCombID is the only String. Swapping two parameters of the same type still compiles,
    ''' so keep the order identical to WormGearCal.Calculate.
    ''' </summary>
    Public Function A_CALCULATE(ByVal sstdChoosen As Short, ByVal sDGeometryParametersFlag As Short, ByVal sDDesigMethodFlag As Short, ByVal sDLoadFlag As Short, ByVal sDDriverFlag As Short, ByVal sDWithFanFlag As Short, ByVal sDOilCoolingflag As Short, ByVal sDLubCoolFlag As Short, ByVal sToothForm As Short, ByVal sWormDiaQuotient As Double, ByVal sTransmissionRatio As Double, ByVal sCol_1 As Double, ByVal sCol_2 As Double, ByVal sWormTeeth As Double, ByVal sWormGearTeeth As Double, ByVal sUnitCorrection As Double, ByVal sPressureAngle As Double, ByVal sLeadAngleDirection As Short, ByVal sPower As Double, ByVal sSpeed As Double, ByVal sTorque As Double, ByVal sEfficiency As Double, ByVal sRunningPeriod As Double, ByVal sRunningTime As Double, ByVal sTotalRunningTime As Double, ByVal sServiceFactor As Double, ByVal sBearingSpan As Double, ByVal sDistPitchPointBearing As Double, ByVal sUltimateTensileStrength As Double, ByVal sWormGearMountingHoleDia As Double, ByVal sWormSurfaceStressFactor As Double, ByVal sWormGearSurfaceStressFactor As Double, ByVal sWormBendingStressFactor As Double, ByVal sWormGearBendingStressFactor As Double, ByVal sMaterialCombID As String, ByVal sFactor_Y As Double, ByVal sFactor_K3 As Double, ByVal sFactor_Yw As Double, ByVal sE_red As Double, ByVal sMat_ContactStress As Double, ByVal sMat_BendingStress As Double, ByVal sChkUserInput As Boolean) As Struct_WormGearOutputs

    ' Everything passes straight through, including sChkUserInput and sMaterialCombID as given,
    ' even Nothing. Exceptions from Calculate reach the caller.
    A_CALCULATE = PriteRa.WormGearCal.Calculate(sstdChoosen, sDGeometryParametersFlag, sDDesigMethodFlag, sDLoadFlag, sDDriverFlag, sDWithFanFlag, sDOilCoolingflag, sDLubCoolFlag, sToothForm, sWormDiaQuotient, sTransmissionRatio, sCol_1, sCol_2, sWormTeeth, sWormGearTeeth, sUnitCorrection, sPressureAngle, sLeadAngleDirection, sPower, sSpeed, sTorque, sEfficiency, sRunningPeriod, sRunningTime, sTotalRunningTime, sServiceFactor, sBearingSpan, sDistPitchPointBearing, sUltimateTensileStrength, sWormGearMountingHoleDia, sWormSurfaceStressFactor, sWormGearSurfaceStressFactor, sWormBendingStressFactor, sWormGearBendingStressFactor, sMaterialCombID, sFactor_Y, sFactor_K3, sFactor_Yw, sE_red, sMat_ContactStress, sMat_BendingStress, sChkUserInput)


    End Function
End Class
