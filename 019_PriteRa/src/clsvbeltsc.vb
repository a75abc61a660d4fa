''' <summary>
''' Thin front end over VBelts_Cal. No state is kept between calls.
''' </summary>
Public Class clsVBeltsC

    ''' <summary>
    ''' The P3, 13 and 23 members apply only to three pulleys, as their comments say.
    ''' Struct_TrRatio_12 is pinion over gear speed: 1200 rpm to 400 rpm gives 3. Struct_NoOfBelts
    ''' is a Double, although the sBeltNo argument is a Short.
    ''' </summary>
    Public Structure Struct_VBeltsOutputs
        'Description   : V Belts Output Parameters Structure

        'Pinion Speed
        Public Struct_Speed_P1 As Double
        'Gear Speed
        Public Struct_Speed_P2 As Double
        'Gear Speed when there are three pulleys
        Public Struct_Speed_P3 As Double
        'Pinion Torque 
        Public Struct_Torque_P1 As Double
        'Gear Torque
        Public Struct_Torque_P2 As Double
        'Pinion Torque when there are three pulleys
        Public Struct_Torque_P3 As Double
        'Pinion Arc Of Contact
        Public Struct_ArcOfContact_P1 As Double
        'Gear Arc Of Contact
        Public Struct_ArcOfContact_P2 As Double
        'Gear Arc Of Contact Arc Of Contact when there are three pulleys
        Public Struct_ArcOfContact_P3 As Double
        'Contact Correction Factor  Pinion
        Public Struct_ContCorrFactor_P1 As Double
        'Contact Correction Factor Gear
        Public Struct_ContCorrFactor_P2 As Double
        'Contact Correction Factor  Pinion Gear 1 when there are three pulleys
        Public Struct_ContCorrFactor_P3 As Double
        'Pinion Pitch Diameter
        Public Struct_PitchDiameter_P1 As Double
        'Gear Pitch Diameter
        Public Struct_PitchDiameter_P2 As Double
        'Gear Pitch Diameter 1 when there are three pulleys
        Public Struct_PitchDiameter_P3 As Double
        'Pinion Outside Diameter
        Public Struct_OutsideDiameter_P1 As Double
        'Gear Outside Diameter 
        Public Struct_OutsideDiameter_P2 As Double
        'Gear Outside Diameter when there are three pulleys
        Public Struct_OutsideDiameter_P3 As Double
        'Groove Pitch
        Public Struct_GroovePitch As Double
        'Pitch Width
        Public Struct_PitchWidth As Double
        'Face Distance
        Public Struct_FaceDistance As Double
        'Groove Height
        Public Struct_GrooveHeight As Double
        'Groove Depth
        Public Struct_GrooveDepth As Double
        'Belt Width
        Public Struct_BeltWidth As Double
        'Belt Height
        Public Struct_BeltHeight As Double
        'Sheave Width
        Public Struct_SheaveWidth As Double
        'Pinion Angle subtided by the belt while meshing with pulley = Groove Angle
        Public Struct_GrooveAngle_P1 As Double
        'Gear Angle subtided by the belt while meshing with pulley
        Public Struct_GrooveAngle_P2 As Double
        'Gear Angle subtided by the belt while meshing with pulley, when there are three pulleys
        Public Struct_GrooveAngle_P3 As Double
        'Included Angle Of the belter
        Public Struct_IncludedAngle_belt As Double
        'Speed Ratio  = Pinion speed / Gear speed
        Public Struct_TrRatio_12 As Double
        'Speed Ratio Idler = Pinion speed / Gear speed, when there are three pulleys 
        'although there are three pulleys, the final speed is one of other
        Public Struct_TrRatio_13 As Double
        'Center Distance between Pinion and Gear
        Public Struct_CenterDistance_12 As Double
        'Center Distance between Pinion and Gear1, when there are three pulleys
        Public Struct_CenterDistance_13 As Double
        'Center Distance between Gear1 and Gear2, when there are three pulleys
        Public Struct_CenterDistance_23 As Double
        'Corrected Center Distance 
        Public Struct_CD12Corrected As Double
        'Corrected Center Distance1, when there are three pulleys
        Public Struct_CD13Corrected As Double
        'Corrected Center Distance2, when there are three pulleys
        Public Struct_CD23Corrected As Double
        'Input Power
        Public Struct_InputPower As Double
        'Design power
        Public Struct_DesignPower As Double
        'Power Rating
        Public Struct_PowerRating As Double
        'No Of Belts
        Public Struct_NoOfBelts As Double
        'Belt Pitch Length
        Public Struct_BeltPitchLength As Double
        'Standard Pitch Length
        Public Struct_StdBeltPitchLength As Double
        'Tangential Force
        Public Struct_TangentialForce As Double
        'Centrifugal Force
        Public Struct_CentrifugalForce As Double
        'Tight Side Tension
        Public Struct_TightSideTension As Double
        'Slack Side Tension
        Public Struct_SlackSideTension As Double
        'Minimum Operating Tension
        Public Struct_MinOperatingTension As Double
        'Bearing Load 
        Public Struct_BearingLoad As Double
        'Circumferential Velocity
        Public Struct_circumferetialVelocity As Double
        'Strength Check
        Public Struct_StrengthCheck As Boolean
        'Theoretical Load
        Public Struct_TheoroticalLoad As Double
        'Allowable Load
        Public Struct_AllowableLoad As Double
        'Calculated Load
        Public Struct_CalculatedLoad As Double
        ' Belt Length Correction Factor
        Public Struct_BLenCorrFactor As Double
        'No of Belt Factor
        Public Struct_BeltNoFactor As Double
        'Failure String
        Public Struct_FailureString As String
        ' Geometry Failure
        Public IsGeometryFailed As Boolean
    End Structure


    ''' <summary>
    ''' Twenty-seven positional parameters. Unlike the synchronous-belt call, this one takes pitch
    ''' diameters rather than tooth counts, adds sBeltNo, sBeltPitchLength and sGrooveProfile, and
    ''' has no belt designation. Adjacent Doubles of the same kind can be swapped without a compile
    ''' error.
    ''' </summary>
    Public Function A_CALCULATE(ByVal sDCriteriaFlag As Short, ByVal sDMethodFlag As Short _
                                , ByVal sLoadFlag As Short, ByVal sPower As Double _
                                , ByVal sTorque As Double, ByVal sSpeed As Double _
                                , ByVal sEfficiency As Double, ByVal sServiceFactor As Double _
                                , ByVal sSectionID As Short, ByVal sTrRatio12 As Double _
                                , ByVal sTrRatio13 As Double, ByVal sPitchDia_P1 As Double _
                                , ByVal sPitchDia_P2 As Double, ByVal sPitchDia_P3 As Double _
                                , ByVal sBeltNo As Short, ByVal sCenterDistance12 As Double _
                                , ByVal sCenterDistance13 As Double, ByVal sCenterDistance23 As Double _
                                , ByVal sBeltPitchLength As Double, ByVal sNoOfPulleys As Short _
                                , ByVal sstdChoosen As Short, ByVal sGrooveProfile As Short _
                                , ByVal sCDFlag13 As Integer, ByVal sCDFlag23 As Integer _
                                , ByVal sMountingHD_1 As Double, ByVal sMountingHD_2 As Double _
                                , ByVal sMountingHD_3 As Double) As Struct_VBeltsOutputs

        ' Arguments go to VBelts_Cal.Calculate in the same order they are declared. The returned
        ' structure is not altered here.
        A_CALCULATE = PriteRa.VBelts_Cal.Calculate(sDCriteriaFlag, sDMethodFlag, sLoadFlag _
                , sPower, sTorque, sSpeed, sEfficiency, sServiceFactor, sSectionID _
                , sTrRatio12, sTrRatio13, sPitchDia_P1, sPitchDia_P2, sPitchDia_P3 _
                , sBeltNo, sCenterDistance12, sCenterDistance13, sCenterDistance23 _
                , sBeltPitchLength, sNoOfPulleys, sstdChoosen, sGrooveProfile, sCDFlag13 _
                , sCDFlag23, sMountingHD_1, sMountingHD_2, sMountingHD_3)

    End Function

End Class
