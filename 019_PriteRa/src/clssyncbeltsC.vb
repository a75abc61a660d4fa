''' <summary>
''' Positional pass-through to SyncBeltsC.Calculate with no checks or conversions. The class has no
''' fields, so instances hold no state between calls.
''' </summary>
Public Class clsSyncBeltsC

    ''' <summary>
    ''' The P3, 13 and 23 members apply only to a three-pulley layout, as their comments say.
    ''' Struct_TrRatio_12 is pinion speed over gear speed: 1500 rpm driving 750 rpm gives 2. Members
    ''' never assigned stay 0, False or Nothing.
    ''' </summary>
    Public Structure Struct_SyncBeltsOutputs

        'Description   : Sync Belts Parameters Structure

        ' Pinion Number Of Teeth
        Public Struct_NoOfTeeth_P1 As Double
        ' Gear Number Of Teeth
        Public Struct_NoOfTeeth_P2 As Double
        ' Gear Number Of Teeth when there are three pulleys
        Public Struct_NoOfTeeth_P3 As Double
        ' Pinion Speed
        Public Struct_Speed_P1 As Double
        ' Gear Speed
        Public Struct_Speed_P2 As Double
        ' Gear Speed when there are three pulleys
        Public Struct_Speed_P3 As Double
        ' Pinion Torque 
        Public Struct_Torque_P1 As Double
        ' Gear Torque
        Public Struct_Torque_P2 As Double
        'Pinion Torque when there are three pulleys
        Public Struct_Torque_P3 As Double
        'Pinion Arc Of Contact
        Public Struct_ArcOfContact_P1 As Double
        'Gear Arc Of Contact
        Public Struct_ArcOfContact_P2 As Double
        'Gear Arc Of Contact when there are three pulleys
        Public Struct_ArcOfContact_P3 As Double
        'Pinion Pitch Diameter
        Public Struct_PitchDiameter_P1 As Double
        'Gear Pitch Diameter
        Public Struct_PitchDiameter_P2 As Double
        'Gear Pitch Diameter when there are three pulleys
        Public Struct_PitchDiameter_P3 As Double
        'Pinion Outside Diameter
        Public Struct_OutsideDiameter_P1 As Double
        'Gear Outside Diameter
        Public Struct_OutsideDiameter_P2 As Double
        'Gear Outside Diameter when there are three pulleys
        Public Struct_OutsideDiameter_P3 As Double
        ' Pinion Angle subtided by the belt while meshing with pulley = Groove Angle
        Public Struct_GrooveAngle_P1 As Double
        'Gear Angle subtided by the belt while meshing with pulley
        Public Struct_GrooveAngle_P2 As Double
        'Gear Angle subtided by the belt while meshing with pulley, when there are three pulleys
        Public Struct_GrooveAngle_P3 As Double
        'Speed Ratio  = Pinion speed / Gear speed
        Public Struct_TrRatio_12 As Double
        'Speed Ratio  = Pinion speed / Gear speed, when there are three pulleys
        'although there are three pulleys, the final three speeds are two (two gears(pinion) and one common idler gear speed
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
        'Belt Pitch Length
        Public Struct_BeltPitchLength As Double
        'Standard Pitch Length
        Public Struct_StdBeltPitchLength As Double
        'Belt Designation
        Public Struct_BeltDesignation As Integer
        'Tangential Force
        Public Struct_TangentialForce As Double
        'Centrifugal Force
        Public Struct_CentrifugalForce As Double
        'Total Tensile Force
        Public Struct_TotalTensileForce As Double
        'Circumferential Velocity
        Public Struct_circumferetialVelocity As Double
        'Strength Check
        Public Struct_StrengthCheck As Boolean
        'Table Load
        Public Struct_TableLoad As Double
        'Allowable Load
        Public Struct_AllowableLoad As Double
        'Calculated Load
        Public Struct_CalculatedLoad As Double
        'Failure String
        Public Struct_FailureString As String
        'Belt Pitch
        Public Struct_BeltPitch As Double
        'Belt Tooth Angle
        Public Struct_BTAngle As Double
        'Belt Tooth Height
        Public Struct_BTHeight As Double
        'Belt Total Height
        Public Struct_BTotalHeight As Double
        'Belt Tooth Top Width
        Public Struct_BTTopWidth As Double
        'Belt Tooth Top Fillet Radius
        Public Struct_BTTopFilletRadius As Double
        'Belt Tooth Root Fillet Radius
        Public Struct_BTRootFilletRadius As Double
        'Pulley Tooth Groove Bottom Width
        Public Struct_PTGrooveBottomWidth As Double
        'Pulley Tooth Groove Depth
        Public Struct_PTGrooveDepth As Double
        'Pulley Tooth Groove angle
        Public Struct_PTGrooveAngle As Double
        'Pulley Tooth Inside Root Radius
        Public Struct_PTInsideRootRadius As Double
        'Pulley Tooth Outside Root Radius
        Public Struct_PTOutsideRoothRadius As Double
        'Nominal Pulley Width
        Public Struct_PNomWidth As Double
        'Pulley Flanged Width
        Public Struct_PFlangedWidth As Double
        'Pulley Un Flanged Width
        Public Struct_PUnFlangedWidth As Double
        'Calculated Belt Teeth
        Public Struct_CalBeltTeeth As Double
        'Standard Belt Teeth
        Public Struct_StdBeltTeeth As Double
        'Calculated Pulley Teeth
        Public Struct_CalPulleyTeeth As Double
        'Standard Pulley Teeth
        Public Struct_StdPulleyTeeth As Double
        'Ratio Factor
        Public Struct_RatioFactor As Double
        'Teeth In Mesh
        Public Struct_TeethInMesh As Double
        'Teeth In Mesh Factor
        Public Struct_TeethInMeshFactor As Double
        'Width Factor
        Public Struct_WidthFactor As Double
        'Number Of Belt Teeth
        Public Struct_NOfBeltTeeth As Double
        'Geometry Fail string
        Public Struct_IsGeometryFail As Boolean
    End Structure


    ''' <summary>
    ''' Twenty-five parameters, several runs of them adjacent Doubles: three tooth counts, three
    ''' center distances and three mounting-hole diameters. Swapping two of the same type still
    ''' compiles, so the order here must stay identical to Calculate's.
    ''' </summary>
    Public Function A_CALCULATE(ByVal sDCriteriaFlag As Short, ByVal sDMethodFlag As Short, ByVal sLoadFlag As Short _
                                , ByVal sPower As Double, ByVal sTorque As Double _
            , ByVal sSpeed As Double, ByVal sEfficiency As Double _
            , ByVal sServiceFactor As Double, ByVal sSectionID As Short _
            , ByVal sTrRatio12 As Double, ByVal sTrRatio13 As Double _
            , ByVal sNoOfTeeth_P1 As Double, ByVal sNoOfTeeth_P2 As Double _
            , ByVal sNoOfTeeth_P3 As Double, ByVal sCenterDistance12 As Double _
            , ByVal sCenterDistance13 As Double, ByVal sCenterDistance23 As Double _
            , ByVal sNoOfPulleys As Short, ByVal sstdChoosen As Short _
            , ByVal sCDFlag13 As Integer, ByVal sCDFlag23 As Integer _
            , ByVal sBeltDesignation As Integer, ByVal sMountingHD_1 As Double _
            , ByVal sMountingHD_2 As Double _
            , ByVal sMountingHD_3 As Double) As Struct_SyncBeltsOutputs


        ' The result structure is handed back unchanged, and exceptions from Calculate propagate
        ' to the caller.
        A_CALCULATE = PriteRa.SyncBeltsC.Calculate(sDCriteriaFlag, sDMethodFlag, sLoadFlag, sPower _
                    , sTorque, sSpeed, sEfficiency, sServiceFactor, sSectionID, sTrRatio12, sTrRatio13, sNoOfTeeth_P1 _
                    , sNoOfTeeth_P2, sNoOfTeeth_P3, sCenterDistance12, sCenterDistance13, sCenterDistance23, sNoOfPulleys _
                    , sstdChoosen, sCDFlag13, sCDFlag23, sBeltDesignation, sMountingHD_1 _
                    , sMountingHD_2, sMountingHD_3)
    End Function

End Class
