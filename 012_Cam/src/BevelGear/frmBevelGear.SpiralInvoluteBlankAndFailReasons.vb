' Builds the point data and dimensions for a spiral bevel gear solid model, and runs the form's
' failure-reason and material dialogs. prepGetInvoluteCurve_SpiralBevelGear derives cone angles
' and radii from BevelGear. It samples an involute profile at each end of the face and a
' logarithmic spiral between them. It passes these, with a dimension table, to
' RSE_BevelGear_Spiral and keeps the returned feature names for the pinion (GearNumber 0) or the
' gear (1). UpdateBlank repeats the angle derivation with small-angle arithmetic to fill a
' caller's dimension array. OpenDisplayFailReasonsForm splits FailureReasonNumbers on "##", drops
' repeats through SortFailureStringsnumber, maps the numbers to messages, then shows and keeps
' them.
Option Strict Off
Option Explicit On

Imports SELISTCTRLXLib

Namespace BevelGear
Partial Friend Class frmBevelGear
	Inherits System.Windows.Forms.Form
	
	'cPressureAngle give the value of pressure angle of the gear in radians
	
	'Gear number parameter differentiates between the gears in the pair using 0 for pinion and 1 for gear
	
	'This modelflag parameter differentiates between spur  versions 4,5 as in that case the sign convention is different
	
	'SpiralAngDirection parameter decides the direction of spiral. It takes 0 for right hand and 1 for left hand spiral.
	
	
	Private Function prepGetInvoluteCurve_SpiralBevelGear(ByRef cPressureAngle As Double, ByRef cNumberofTeeth As Double, ByRef cOutsideDiameter As Double, ByRef cBaseDiameter As Double, ByRef cPitchDiameter As Double, ByRef cRootDiameter As Double, ByRef cGearWidth As Double, ByRef cToothRootRadius As Double, ByRef GearNumber As Short, ByVal cModelFlagV18 As Short, SpiralAngDirection As Short) As Integer
		
        'clsSpurGearModel for Bevel Gear Solid model
        Dim Modelobj As New SEERModel.clsSpurGearModel
        ' RSE_BevelGear_Spiral fills this with the feature names that are copied into the
        ' EditToothFeatureName and related P or G fields at the end.
        Dim system_name As SEERModel.clsSpurGearModel.SystemNames
        ' Eight entries, indices 0 to 7, each set below as a name/value pair: a1 to a4, alfa1 to
        ' alfa3 and Ext_rad. Lengths are in millimetres and angles in degrees.
        Dim value_accept(7) As SEERModel.clsSpurGearModel.dim_array
        Dim ShaftAngle, PitchAngle_1, PitchAngle_2, ConeAngle As Double
        Dim PitchRadius, Slanted_module, RcdSpiralAng As Double
        Dim RcdSpira As Double
        Dim NoofTeethP As Integer
        Dim NoofTeethG, Mod_coeff, Module_tan, OD1 As Double
        Dim FaceWidth, PitchDiaP, PitchDiaG As Double
        Dim RcdAddendum, RstDedendum, RstSpiralAngle As Double
        Dim RcdSpiralAngle, RadiusDifference, CP As Double
        Dim RcdAddendumRadius As Double
        Dim HalfLatA_rst, AddendumRadius_rcd, HalfLatB_rst, FootRadiusRoot, FootRadiusTip, DedendumRadius_rcd As Double
        Dim RootRadius_rcd_tip, RootRadius_rcd_root As Double
        Dim HeightBase_rcd, HalfLatBtop_rcd, HalfLatThetaB_rcd As Double
        Dim SpiralAngle_tap As Double
        Dim Height_inc As Double
        Dim RstInvRad, RstAddInvRad As Double
        Dim CenterX, CenterY As Double
        Dim Lambda, XPoint, YPoint As Double
        Dim Involangle, InvolRcdRadius, InvolRstRadius, BaseRadius, RadiusinInv As Double
        Dim ArcInvolute_tap As Double
        ' Each step is in the units of its own loop: StepInvAng is degrees of roll angle between
        ' involute samples, and StepAng is millimetres of slant length between spiral samples.
        Const StepInvAng As Double = 5
        Const StepAng As Double = 5


        Try
            ' Index 1001 gives 1002 slots. Slots 0 and 1 are kept for a root point found later,
            ' and from slot 2 on, each pair holds the x,y of one involute sample. Array.Resize
            ' cuts the arrays to the used length before they are passed on.
            Dim OuterInvolutePoints(1001), InnerInvolutePoints(1001) As Double
            ' Holds x,y pairs of the spiral centre line; each sample takes two slots, so at most
            ' 500 samples fit.
            Dim SpiralAngle(1000) As Double
            ' Roll angles run from 0 to 60 in steps of 5, which gives 13 samples per profile, so
            ' each involute array ends with 2 + 26 = 28 used slots.
            Dim MaxInvolAngle As Double = 60

            'To calculate Shaft Angle given as 90 for right angled bevel gear and the sine laws are to be used to calculate the pitch angle
            'These values are required for general values in Rst chart

            ShaftAngle = Me.BevelGear.ShaftAngle * 180 / Math.PI

            NoofTeethP = Me.BevelGear.NumberOfTeethP
            ' number of teeth in the pinion
            NoofTeethG = Me.BevelGear.NumberOfTeethG
            'number of teeth in the gear
            Mod_coeff = Me.BevelGear.TanModuleP * 1000
            Module_tan = Mod_coeff ' modulee in terms of tangential direction

            ' RcdAddendum is 1.25 module and gives the larger of the two angular offsets below;
            ' Module_tan gives the smaller.
            RcdAddendum = Module_tan * 1.25
            FaceWidth = Me.BevelGear.FaceWidthP * 1000
            ' FaceWidth parameter is assigned to the facewidth variable to assure that a different variable for each of the gear
            PitchDiaP = Me.BevelGear.PitchDiameterP * 1000  'PitchDiaP variable stores the pitch diameter of the pinion
            PitchDiaG = Me.BevelGear.PitchDiameterG * 1000


            ' PitchRadius is first a scratch ratio for tan(angle1) = sin(shaft) / (zG/zP +
            ' cos(shaft)); the GearNumber branch reassigns it to a real radius. Example: shaft 90
            ' with 20 and 40 teeth gives 2 + 0 = 2, so PitchAngle_1 = atan(1/2) = 26.565 and
            ' PitchAngle_2 = 63.435.
            PitchRadius = (NoofTeethG / NoofTeethP) + Math.Cos(ShaftAngle * (Math.PI / 180))

            PitchAngle_1 = Math.Atan(Math.Sin(ShaftAngle * (Math.PI / 180)) / PitchRadius) * (180 / Math.PI)
            PitchAngle_2 = ShaftAngle - PitchAngle_1
            ' Slant length along the pitch cone, D_G / (2 sin angle2). With a 3 mm module and 40
            ' teeth (D_G = 120) this is 120 / 1.789 = 67.08, the value used in the later examples.
            Slanted_module = PitchDiaG / (2 * Math.Sin(PitchAngle_2 * Math.PI / 180))


            ' These are the angles subtended at that slant length by the 1.25-module and 1-module
            ' heights: atan(3.75/67.08) = 3.20 and atan(3/67.08) = 2.56 degrees.
            RcdSpiralAng = Math.Atan(RcdAddendum / Slanted_module) * 180 / Math.PI
            RcdSpira = Math.Atan(Module_tan / Slanted_module) * 180 / Math.PI
            ' The module offset is added to the pitch angle and the 1.25-module offset is
            ' subtracted. ConeAngle and RstDedendum serve the pinion, and RcdSpiralAngle and
            ' RstSpiralAngle serve the gear, as the branches below use them. Example pinion:
            ' 26.565 + 2.56 = 29.13 and 26.565 - 3.20 = 23.37.
            ConeAngle = PitchAngle_1 + RcdSpira
            RcdSpiralAngle = PitchAngle_2 + RcdSpira
            RstDedendum = PitchAngle_1 - RcdSpiralAng
            RstSpiralAngle = PitchAngle_2 - RcdSpiralAng


            ' Only GearNumber 0 (pinion) and 1 (gear) set these radii; any other value leaves them
            ' at zero for the rest of the method.
            If GearNumber = 0 Then
                PitchRadius = PitchDiaP / 2

                ' r / tan(angle) is the axial distance to the pitch circle, and the hypotenuse
                ' AddendumRadius_rcd is again the slant length. Pinion example: r = 30, tan 26.565
                ' = 0.5, so 60, and sqrt(900 + 3600) = 67.08.
                HalfLatA_rst = PitchRadius / (Math.Tan(PitchAngle_1 * Math.PI / 180))
                AddendumRadius_rcd = Math.Sqrt(Math.Pow(PitchRadius, 2) + Math.Pow(HalfLatA_rst, 2))
                ' HalfLatB_rst adds the 1.25-module height at right angles to the slant length:
                ' sqrt(67.08^2 + 3.75^2) = 67.18. The foot radii split it by the smaller cone
                ' angle, so FootRadiusRoot = 67.18 x sin 23.37 = 26.65.
                HalfLatB_rst = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(RcdAddendum, 2))
                DedendumRadius_rcd = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(Module_tan, 2))
                FootRadiusRoot = HalfLatB_rst * Math.Sin(RstDedendum * Math.PI / 180)
                FootRadiusTip = HalfLatB_rst * Math.Cos(RstDedendum * Math.PI / 180)
                RootRadius_rcd_tip = HalfLatA_rst * Math.Sin(ConeAngle * Math.PI / 180)
                RootRadius_rcd_root = HalfLatA_rst * Math.Cos(ConeAngle * Math.PI / 180)
                ' These are the radial and axial parts of the point FaceWidth in from the outer
                ' end along the pitch cone; RstInvRad recombines them.
                RadiusDifference = (AddendumRadius_rcd - FaceWidth) * Math.Sin(PitchAngle_1 * Math.PI / 180)
                HeightBase_rcd = (AddendumRadius_rcd - FaceWidth) * Math.Cos(PitchAngle_1 * Math.PI / 180)
                ' Mounting hole diameter in millimetres; its half becomes a4 and the lower bound
                ' for Ext_rad.
                OD1 = Me.BevelGear.MountingHoleDiameterP * 1000
            ElseIf GearNumber = 1 Then
                PitchRadius = PitchDiaG / 2

                HalfLatA_rst = PitchRadius / (Math.Tan(PitchAngle_2 * Math.PI / 180))
                AddendumRadius_rcd = Math.Sqrt(Math.Pow(PitchRadius, 2) + Math.Pow(HalfLatA_rst, 2))
                HalfLatB_rst = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(RcdAddendum, 2))
                DedendumRadius_rcd = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(Module_tan, 2))
                FootRadiusRoot = HalfLatB_rst * Math.Sin(RstSpiralAngle * Math.PI / 180)
                FootRadiusTip = HalfLatB_rst * Math.Cos(RstSpiralAngle * Math.PI / 180)
                RootRadius_rcd_tip = HalfLatA_rst * Math.Sin(RcdSpiralAngle * Math.PI / 180)
                RootRadius_rcd_root = HalfLatA_rst * Math.Cos(RcdSpiralAngle * Math.PI / 180)
                RadiusDifference = (AddendumRadius_rcd - FaceWidth) * Math.Sin(PitchAngle_2 * Math.PI / 180)
                HeightBase_rcd = (AddendumRadius_rcd - FaceWidth) * Math.Cos(PitchAngle_2 * Math.PI / 180)
                OD1 = Me.BevelGear.MountingHoleDiameterG * 1000
            End If

            ' Here a3 is one module; UpdateBlank writes a3 with a floor of 3 instead.
            Dim extraclearance As Double = Module_tan
            RcdAddendumRadius = AddendumRadius_rcd
            ' Reduces to |AddendumRadius_rcd - FaceWidth|, the slant length at the inner end of
            ' the face, for example 67.08 - 20 = 47.08. It places the inner profile and ends the
            ' spiral.
            RstInvRad = Math.Sqrt(Math.Pow(RadiusDifference, 2) + Math.Pow(HeightBase_rcd, 2))
            HalfLatBtop_rcd = Mod_coeff * ((Slanted_module - FaceWidth) / Slanted_module)
            HalfLatThetaB_rcd = 1.25 * HalfLatBtop_rcd
            RstAddInvRad = Math.Sqrt(Math.Pow(RstInvRad, 2) + Math.Pow(HalfLatThetaB_rcd, 2)) ' to find radius from tip of the gear in an involute curve

            value_accept(0).dim_name = "a1"
            value_accept(0).dim_value = AddendumRadius_rcd
            value_accept(1).dim_name = "a2"
            value_accept(1).dim_value = FaceWidth
            value_accept(2).dim_name = "a3"
            value_accept(2).dim_value = extraclearance
            value_accept(3).dim_name = "a4"
            value_accept(3).dim_value = OD1 / 2

            ' alfa1, alfa2 and alfa3 take the smaller cone angle, the pitch angle and the larger
            ' cone angle of the member being built.
            If GearNumber = 0 Then
                value_accept(4).dim_name = "alfa1"
                value_accept(4).dim_value = RstDedendum
                value_accept(5).dim_name = "alfa2"
                value_accept(5).dim_value = PitchAngle_1
                value_accept(6).dim_name = "alfa3"
                value_accept(6).dim_value = ConeAngle
            ElseIf GearNumber = 1 Then
                value_accept(4).dim_name = "alfa1"
                value_accept(4).dim_value = RstSpiralAngle
                value_accept(5).dim_name = "alfa2"
                value_accept(5).dim_value = PitchAngle_2
                value_accept(6).dim_name = "alfa3"
                value_accept(6).dim_value = RcdSpiralAngle
            End If

            ' Ext_rad starts at half the face width plus the hole radius and is held below
            ' FootRadiusRoot minus the clearance. Example with module 3 and FootRadiusRoot 26.65:
            ' face 20 and hole 20 give 20, under 23.65, so it stays. Face 40 gives 30, which is
            ' clamped to 21.65. The raise to hole radius + 2 applies only after such a clamp falls
            ' to the hole radius or below.
            Dim Extension_radius1 As Double, alreadExtendFlag As Boolean = False
            Extension_radius1 = FaceWidth * 0.5 + OD1 / 2
            If Extension_radius1 >= FootRadiusRoot - extraclearance Then
                Extension_radius1 = FootRadiusRoot - (extraclearance + 2)
                alreadExtendFlag = True
            End If
            If alreadExtendFlag = True And Extension_radius1 <= (OD1 / 2) Then
                Extension_radius1 = (OD1 / 2) + 2
                alreadExtendFlag = False
            End If

            value_accept(7).dim_name = "Ext_rad"
            value_accept(7).dim_value = Extension_radius1


            ''Bevelgear first approximation uses involute profile for tip and root with 2.5 module
            Dim WidthAddendum(1) As Integer
            ' These are extra lengths beyond each end of the face for the profiles and the spiral,
            ' rounded up and stored as Integer: face 20 gives ceil(2.5) = 3 and ceil(3.33) = 4.
            WidthAddendum(0) = Math.Ceiling(FaceWidth / 8)
            WidthAddendum(1) = Math.Ceiling(FaceWidth / 6)

            Dim RcdAddendum_prf As Double
            ' Scales the module to the outer station, Slanted_module + WidthAddendum(0) along the
            ' cone: 3 x 70.08 / 67.08 = 3.134. The profile is then built as a spur involute on
            ' this scaled module.
            RcdAddendum_prf = Module_tan * ((Slanted_module + WidthAddendum(0)) / Slanted_module)

            Dim PitchDiaP_prf, RootCircleDiameter, BasecircleDiameter, RootDiameter_AddWidth1, ProfileRadius, XtractedDiameter As Double
            If GearNumber = 0 Then
                PitchDiaP_prf = NoofTeethP * RcdAddendum_prf
                ' Pitch diameter is z times the scaled module (20 x 3.134 = 62.68). Base diameter
                ' multiplies it by the cosine of BevelGear.PressureAngle, read as radians. Root
                ' subtracts 2.5 scaled modules times the cosine of the pitch angle.
                BasecircleDiameter = PitchDiaP_prf * Math.Cos(Me.BevelGear.PressureAngle)
                RootDiameter_AddWidth1 = PitchDiaP_prf - (2.5 * RcdAddendum_prf * Math.Cos(PitchAngle_1 * Math.PI / 180))
                ProfileRadius = PitchDiaP_prf / 2
            ElseIf GearNumber = 1 Then
                PitchDiaP_prf = NoofTeethG * RcdAddendum_prf
                BasecircleDiameter = PitchDiaP_prf * Math.Cos(Me.BevelGear.PressureAngle)
                RootDiameter_AddWidth1 = PitchDiaP_prf - (2.5 * RcdAddendum_prf * Math.Cos(PitchAngle_2 * Math.PI / 180))
                ProfileRadius = PitchDiaP_prf / 2
            End If

            ' The smaller of the root and base diameters becomes the circle that closes the
            ' profile. The larger becomes BaseRadius, the circle the involute is generated from.
            ' Equal values take the first branch.
            If RootDiameter_AddWidth1 <= BasecircleDiameter Then
                RootCircleDiameter = RootDiameter_AddWidth1
                XtractedDiameter = BasecircleDiameter
            ElseIf RootDiameter_AddWidth1 > BasecircleDiameter Then
                RootCircleDiameter = BasecircleDiameter
                XtractedDiameter = RootDiameter_AddWidth1
            End If
            Dim AngularPitch_Rcd As Double
            If GearNumber = 0 Then
                ' Tooth count over the cosine of the pitch angle: 20 / cos 26.565 = 22.36. CP is
                ' the chord of a circle of diameter 22.36 x 3.134 spanning 180/22.36 degrees:
                ' 70.08 x sin 4.025 = 4.92.
                AngularPitch_Rcd = Me.BevelGear.NumberOfTeethP / Math.Cos(PitchAngle_1 * Math.PI / 180)
            ElseIf GearNumber = 1 Then
                AngularPitch_Rcd = Me.BevelGear.NumberOfTeethG / Math.Cos(PitchAngle_2 * Math.PI / 180)
            End If
            Dim ToothAngleErr As Double
            ToothAngleErr = 90 / AngularPitch_Rcd

            CP = AngularPitch_Rcd * RcdAddendum_prf * Math.Sin(ToothAngleErr * Math.PI / 180)

            BaseRadius = XtractedDiameter / 2
            Dim InvolutePlaneAngle, HalfCircularPitch_rcd, ProfileChordHeight As Double
            ' Computes the pressure angle at ProfileRadius on an involute of BaseRadius, then its
            ' involute function tan a - a. This needs ProfileRadius >= BaseRadius, or Sqrt yields
            ' NaN and every point becomes NaN.
            InvolRcdRadius = Math.Atan(Math.Sqrt(ProfileRadius ^ 2 - BaseRadius ^ 2) / BaseRadius)
            InvolutePlaneAngle = Math.Tan(InvolRcdRadius) - InvolRcdRadius
            Dim angle_beta As Double
            HalfCircularPitch_rcd = -CP / 2
            ' angle_beta is half the angle that chord CP subtends at ProfileRadius. At the sample
            ' whose radius equals ProfileRadius, the rotation term reduces to exactly angle_beta,
            ' because RadiusinInv there equals InvolutePlaneAngle.
            ProfileChordHeight = Math.Sqrt(ProfileRadius ^ 2 - (CP / 2) ^ 2)
            angle_beta = Math.Atan(CP / (2 * ProfileChordHeight))
            Involangle = 0.0

            ' Starts at 2 so that slots 0 and 1 stay free for the root point.
            Dim indxvar As Integer = 2

            ' An exception in the outer sampling loop is swallowed here, and the slots filled so
            ' far are kept.
            Try
                OuterInvolutePoints(0) = 0.0
                OuterInvolutePoints(1) = 0.0
                While (Involangle <= MaxInvolAngle)
                    Lambda = (Involangle * Math.PI / 180)
                    ' Lambda is the roll angle in radians. An involute point lies at radius
                    ' BaseRadius x sqrt(1 + Lambda^2) and polar angle Lambda - atan(Lambda), held
                    ' in RadiusinInv. At 60 degrees, Lambda = 1.047 and the radius factor is
                    ' 1.448.
                    InvolRstRadius = Math.Atan(Lambda)
                    RadiusinInv = Lambda - InvolRstRadius
                    Dim deltaX, deltaY As Double
                    'to find x amd y coordinates of involute curve pts with rcd in the centre
                    deltaY = -BaseRadius * Math.Sqrt(1 + (Lambda ^ 2)) * Math.Sin(angle_beta + (InvolutePlaneAngle) - RadiusinInv)
                    deltaX = BaseRadius * Math.Sqrt(1 + (Lambda ^ 2)) * Math.Cos(angle_beta + (InvolutePlaneAngle) - RadiusinInv)
                    Dim deltaZ As Double
                    ' Half the angular pitch of cNumberofTeeth, in radians. The point is turned by
                    ' this plus its own angle deltaZ, measured from the y axis, and then shifted
                    ' down by ProfileRadius, so (0, ProfileRadius) maps to the origin.
                    Dim AngularDisplacement_temp As Double = (360 / cNumberofTeeth) * (Math.PI / 180) / 2
                    deltaZ = Math.Atan(deltaY / deltaX)
                    Dim distancefromrcdcentre As Double = Math.Sqrt((deltaY ^ 2) + (deltaX ^ 2))
                    Dim phi_temp As Double = AngularDisplacement_temp + deltaZ 'phi_temp in radians
                    Dim coordX_rst As Double = distancefromrcdcentre * Math.Sin(phi_temp)
                    Dim coordY_rst As Double = distancefromrcdcentre * Math.Cos(phi_temp)
                    XPoint = coordX_rst
                    YPoint = coordY_rst - ProfileRadius
                    ' Stored in metres, as x then y.
                    OuterInvolutePoints(indxvar) = XPoint / 1000
                    indxvar = indxvar + 1
                    OuterInvolutePoints(indxvar) = YPoint / 1000
                    indxvar = indxvar + 1
                    Involangle = Involangle + StepInvAng
                End While
            Catch ex As Exception

            End Try

            'find the circle center from the involute pts of the curve
            Dim ProfilePitchDia(1) As Double
            Dim slp, y_int, vara, varb, varc, v_rx, v_ry, dia_sq As Double
            Dim solx1, soly1, solx2, soly2 As Double
            CenterX = 0
            CenterY = -PitchDiaP_prf / 2
            ' The first two samples (slots 2 to 5) define a line. It is extended to meet the
            ' circle of radius RootCircleDiameter/2 about (0, -PitchDiaP_prf/2), the gear centre
            ' in these shifted coordinates. Substituting y = slp x + y_int gives vara x^2 + varb x
            ' + varc = 0.
            slp = (OuterInvolutePoints(5) * 1000 - OuterInvolutePoints(3) * 1000) / (OuterInvolutePoints(4) * 1000 - OuterInvolutePoints(2) * 1000)
            y_int = OuterInvolutePoints(3) * 1000 - slp * OuterInvolutePoints(2) * 1000
            varb = 2 * slp * y_int - 2 * CenterY * slp - 2 * CenterX
            varc = (y_int ^ 2) - 2 * CenterY * y_int + (CenterY ^ 2) + (CenterX ^ 2) - ((RootCircleDiameter / 2) ^ 2)
            vara = 1 + (slp ^ 2)
            solx1 = (-varb + Math.Sqrt((varb ^ 2) - (4 * vara * varc))) / (2 * vara)
            soly1 = y_int + (slp * solx1)
            solx2 = (-varb - Math.Sqrt((varb ^ 2) - (4 * vara * varc))) / (2 * vara)
            soly2 = y_int + (slp * solx2)

            ' The intersection with the larger y is kept. v_rx receives the y value and v_ry the x
            ' value, so slot 0 gets the x coordinate.
            If soly1 >= soly2 Then
                v_rx = soly1
                v_ry = solx1
            Else
                v_rx = soly2
                v_ry = solx2
            End If
            OuterInvolutePoints(0) = v_ry / 1000

            ' Slot 1 is not the intersection's y. It is the slant length at the outer station
            ' times tan(pitch angle - smaller cone angle), negated: -(70.08 x tan 3.20) = -3.92
            ' mm. For any other GearNumber, slot 1 stays 0.
            If GearNumber = 0 Then
                dia_sq = Slanted_module + WidthAddendum(0)
                v_rx = -dia_sq * Math.Tan((PitchAngle_1 - RstDedendum) * (Math.PI / 180))
                OuterInvolutePoints(1) = v_rx / 1000
            ElseIf GearNumber = 1 Then
                dia_sq = Slanted_module + WidthAddendum(0)
                v_rx = -dia_sq * Math.Tan((PitchAngle_2 - RstSpiralAngle) * (Math.PI / 180))
                OuterInvolutePoints(1) = v_rx / 1000
            End If
            ' Cuts the array to the 28 used slots.
            Array.Resize(OuterInvolutePoints, indxvar)
            ProfilePitchDia(0) = PitchDiaP_prf

            ''for 2.5 module
            Dim RcdAddendum_pnt As Double

            ' The inner profile scales the module to the station Slanted_module - (FaceWidth +
            ' WidthAddendum(1)): 3 x 43.08 / 67.08 = 1.927. It then repeats every outer-profile
            ' step with these values.
            RcdAddendum_pnt = Module_tan * ((Slanted_module - (FaceWidth + WidthAddendum(1))) / Slanted_module)

            Dim PitchDiaP_pnt As Double
            If GearNumber = 0 Then
                PitchDiaP_pnt = NoofTeethP * RcdAddendum_pnt
                BasecircleDiameter = PitchDiaP_pnt * Math.Cos(Me.BevelGear.PressureAngle)
                RootDiameter_AddWidth1 = PitchDiaP_pnt - (2.5 * RcdAddendum_pnt * Math.Cos(PitchAngle_1 * Math.PI / 180))
            ElseIf GearNumber = 1 Then
                PitchDiaP_pnt = NoofTeethG * RcdAddendum_pnt
                BasecircleDiameter = PitchDiaP_pnt * Math.Cos(Me.BevelGear.PressureAngle)
                RootDiameter_AddWidth1 = PitchDiaP_pnt - (2.5 * RcdAddendum_pnt * Math.Cos(PitchAngle_2 * Math.PI / 180))
            End If

            If RootDiameter_AddWidth1 <= BasecircleDiameter Then
                RootCircleDiameter = RootDiameter_AddWidth1
                XtractedDiameter = BasecircleDiameter
            ElseIf RootDiameter_AddWidth1 > BasecircleDiameter Then
                RootCircleDiameter = BasecircleDiameter
                XtractedDiameter = RootDiameter_AddWidth1
            End If
            ProfileRadius = PitchDiaP_pnt / 2
            If GearNumber = 0 Then
                AngularPitch_Rcd = Me.BevelGear.NumberOfTeethP / Math.Cos(PitchAngle_1 * Math.PI / 180)
            ElseIf GearNumber = 1 Then
                AngularPitch_Rcd = Me.BevelGear.NumberOfTeethG / Math.Cos(PitchAngle_2 * Math.PI / 180)
            End If
            ToothAngleErr = 90 / AngularPitch_Rcd
            CP = AngularPitch_Rcd * RcdAddendum_pnt * Math.Sin(ToothAngleErr * Math.PI / 180)

            BaseRadius = XtractedDiameter / 2
            InvolRcdRadius = Math.Atan(Math.Sqrt(ProfileRadius ^ 2 - BaseRadius ^ 2) / BaseRadius)
            InvolutePlaneAngle = Math.Tan(InvolRcdRadius) - InvolRcdRadius
            HalfCircularPitch_rcd = -CP / 2
            ProfileChordHeight = Math.Sqrt(ProfileRadius ^ 2 - (CP / 2) ^ 2)
            angle_beta = Math.Atan(CP / (2 * ProfileChordHeight))
            indxvar = 2
            InnerInvolutePoints(0) = 0
            InnerInvolutePoints(1) = 0
            Involangle = 0

            ' Same sampling as the outer loop but without its own Try, so an exception here
            ' reaches the outer Catch and the method returns 1.
            While (Involangle <= MaxInvolAngle)
                Lambda = (Involangle * Math.PI / 180)
                InvolRstRadius = Math.Atan(Lambda)
                RadiusinInv = Lambda - InvolRstRadius
                Dim deltaX, deltaY As Double
                'to find x amd y coordinates of involute curve pts with rcd in the centre
                deltaY = -BaseRadius * Math.Sqrt(1 + (Lambda ^ 2)) * Math.Sin(angle_beta + (InvolutePlaneAngle) - RadiusinInv)
                deltaX = BaseRadius * Math.Sqrt(1 + (Lambda ^ 2)) * Math.Cos(angle_beta + (InvolutePlaneAngle) - RadiusinInv)

                Dim deltaZ As Double
                Dim AngularDisplacement_temp As Double = (360 / cNumberofTeeth) * (Math.PI / 180) / 2

                deltaZ = Math.Atan(deltaY / deltaX)
                Dim distancefromrcdcentre As Double = Math.Sqrt((deltaY ^ 2) + (deltaX ^ 2))
                Dim phi_temp As Double = AngularDisplacement_temp + deltaZ 'phi_temp in radians

                Dim coordX_rst As Double = distancefromrcdcentre * Math.Sin(phi_temp)
                Dim coordY_rst As Double = distancefromrcdcentre * Math.Cos(phi_temp)
                XPoint = coordX_rst
                YPoint = coordY_rst - ProfileRadius

                InnerInvolutePoints(indxvar) = XPoint / 1000
                indxvar = indxvar + 1
                InnerInvolutePoints(indxvar) = YPoint / 1000
                indxvar = indxvar + 1
                Involangle = Involangle + StepInvAng
            End While

            'find the circle center from the involute pts of the second curve
            CenterX = 0
            CenterY = -PitchDiaP_pnt / 2
            slp = (InnerInvolutePoints(5) * 1000 - InnerInvolutePoints(3) * 1000) / (InnerInvolutePoints(4) * 1000 - InnerInvolutePoints(2) * 1000)
            y_int = InnerInvolutePoints(3) * 1000 - slp * InnerInvolutePoints(2) * 1000
            varb = 2 * slp * y_int - 2 * CenterY * slp - 2 * CenterX
            varc = (y_int ^ 2) - 2 * CenterY * y_int + (CenterY ^ 2) + (CenterX ^ 2) - ((RootCircleDiameter / 2) ^ 2)
            vara = 1 + (slp ^ 2)
            solx1 = (-varb + Math.Sqrt((varb ^ 2) - (4 * vara * varc))) / (2 * vara)
            soly1 = y_int + (slp * solx1)
            solx2 = (-varb - Math.Sqrt((varb ^ 2) - (4 * vara * varc))) / (2 * vara)
            soly2 = y_int + (slp * solx2)

            If soly1 >= soly2 Then
                v_rx = soly1
                v_ry = solx1
            Else
                v_rx = soly2
                v_ry = solx2
            End If

            ' Slot 1 first takes the intersection's y, and the GearNumber branch below overwrites
            ' it for pinion and gear.
            InnerInvolutePoints(0) = v_ry / 1000
            InnerInvolutePoints(1) = v_rx / 1000

            'find the position of the end pts of pitch dia a3 line end from center of gear
            If GearNumber = 0 Then
                ' Same height rule as the outer profile, measured from RstInvRad -
                ' WidthAddendum(1): 47.08 - 4 = 43.08, the same station used for RcdAddendum_pnt.
                dia_sq = RstInvRad - WidthAddendum(1)
                v_rx = -dia_sq * Math.Tan((PitchAngle_1 - RstDedendum) * (Math.PI / 180))
                InnerInvolutePoints(1) = v_rx / 1000
            ElseIf GearNumber = 1 Then
                dia_sq = RstInvRad - WidthAddendum(1)
                v_rx = -dia_sq * Math.Tan((PitchAngle_2 - RstSpiralAngle) * (Math.PI / 180))
                InnerInvolutePoints(1) = v_rx / 1000
            End If
            Array.Resize(InnerInvolutePoints, indxvar) 'transfer involutes point in meters to be used by solid model
            ProfilePitchDia(1) = PitchDiaP_pnt

            Dim OuterPitchcir, Innerpitchcir, delta_beta As Double
            Dim tempx, tempy As Double

            ' Spiral samples start at the outer station and step down 5 mm while still at or above
            ' Outer - (FaceWidth + both extras). In the example that runs from 70.08 to a bound of
            ' 43.08: six samples, 70.08 to 45.08, leaving Innerpitchcir at 40.08.
            OuterPitchcir = Slanted_module + WidthAddendum(0)

            Innerpitchcir = OuterPitchcir
            indxvar = 0

            While Innerpitchcir >= OuterPitchcir - (FaceWidth + WidthAddendum(0) + WidthAddendum(1))
                Dim tanbeta As Double
                ' BevelGear.SpiralAngle is used as radians. The turning angle grows as tan(spiral)
                ' x ln(Outer / r), a logarithmic spiral. At r = 45.08 with a 35 degree spiral:
                ' 0.700 x ln(1.555) = 0.309 rad.
                tanbeta = Math.Tan((Me.BevelGear.SpiralAngle))
                delta_beta = Math.Log(OuterPitchcir / Innerpitchcir)
                SpiralAngle_tap = tanbeta * delta_beta
                tempx = Innerpitchcir * Math.Sin(SpiralAngle_tap)
                tempy = Innerpitchcir * Math.Cos(SpiralAngle_tap)  'z variation not needed
                ' Hand and member choose the sign of x, and y is always negated. x is positive for
                ' right hand (0) on the pinion and for left hand (1) on the gear, and negative for
                ' the other two combinations.
                If SpiralAngDirection = 0 Then
                    If GearNumber = 0 Then
                        SpiralAngle(indxvar) = tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    Else
                        SpiralAngle(indxvar) = -tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    End If

                ElseIf SpiralAngDirection = 1 Then
                    If GearNumber = 0 Then
                        SpiralAngle(indxvar) = -tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    Else
                        SpiralAngle(indxvar) = tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    End If
                End If

                indxvar = indxvar + 1

                Innerpitchcir = Innerpitchcir - StepAng
            End While

            ' Adds a final sample exactly at the inner profile station RstInvRad -
            ' WidthAddendum(1) (43.08 in the example), unless the loop already ended on it, using
            ' the same sign rules.
            If Innerpitchcir <> RstInvRad - WidthAddendum(1) Then
                Innerpitchcir = RstInvRad - WidthAddendum(1)
                Dim tanbeta As Double
                tanbeta = Math.Tan((Me.BevelGear.SpiralAngle))
                delta_beta = Math.Log(OuterPitchcir / Innerpitchcir)
                SpiralAngle_tap = tanbeta * delta_beta
                tempx = Innerpitchcir * Math.Sin(SpiralAngle_tap)
                tempy = Innerpitchcir * Math.Cos(SpiralAngle_tap)  'z variation not needed
                If SpiralAngDirection = 0 Then
                    If GearNumber = 0 Then
                        SpiralAngle(indxvar) = tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    Else
                        SpiralAngle(indxvar) = -tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000

                    End If
                ElseIf SpiralAngDirection = 1 Then
                    If GearNumber = 0 Then
                        SpiralAngle(indxvar) = -tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    Else
                        SpiralAngle(indxvar) = tempx / 1000
                        indxvar = indxvar + 1
                        SpiralAngle(indxvar) = -tempy / 1000
                    End If
                End If
                indxvar = indxvar + 1

            End If
            Innerpitchcir = RstInvRad - WidthAddendum(1)
            ' The turning angle at the inner station times its radius is the arc by which the
            ' inner profile is offset. For example, 43.08 x 0.700 x ln(70.08/43.08) = 14.68 mm.
            Dim tanbeta_end As Double = Math.Tan((Me.BevelGear.SpiralAngle))
            delta_beta = Math.Log(OuterPitchcir / Innerpitchcir)
            SpiralAngle_tap = tanbeta_end * delta_beta
            ArcInvolute_tap = Innerpitchcir * SpiralAngle_tap  ' we need to rotate the inwolute right with this

            If GearNumber = 0 Then
                ' Converts that arc into degrees of a circle of diameter PitchDiaP_pnt: 14.68 /
                ' (PI x 38.53) x 360 = 43.7. The gear uses 360 minus this value.
                Height_inc = (ArcInvolute_tap / (Math.PI * PitchDiaP_pnt)) * 360
            Else
                Height_inc = 360 - (ArcInvolute_tap / (Math.PI * PitchDiaP_pnt)) * 360
            End If
            ' Trims to the used pairs: 14 slots for the seven samples of the example.
            Array.Resize(SpiralAngle, indxvar)

            ' A return of 1 from the model call is passed straight back as failure; system_name is
            ' read only after the call succeeds.
            If CShort(Modelobj.RSE_BevelGear_Spiral(OuterInvolutePoints, InnerInvolutePoints, SpiralAngle, system_name, cNumberofTeeth, value_accept, RcdAddendumRadius, RstInvRad, ProfilePitchDia, WidthAddendum, Me.BevelGear.SpiralAngle, Height_inc, SpiralAngDirection)) = 1 Then
                Return 1
            End If

            ' The names go to the P fields for the pinion and to the G fields for any other
            ' GearNumber.
            If GearNumber = 0 Then
                EditToothFeatureNameP = system_name.ToothFeatureName
                EditToothPatternNameP = system_name.ToothPatternName
                EditSimplyProtFeatureNameP = system_name.SimplyProtFeatureName
                EditSimplyCutFeatureNameP = system_name.SimplyCutFeatureName
            Else
                EditToothFeatureNameG = system_name.ToothFeatureName
                EditToothPatternNameG = system_name.ToothPatternName
                EditSimplyProtFeatureNameG = system_name.SimplyProtFeatureName
                EditSimplyCutFeatureNameG = system_name.SimplyCutFeatureName
            End If

        Catch excep As Exception
            ' Any exception in the method returns 1; only a complete pass reaches the 0 below.
            Return 1
        End Try
        Return (0)
    End Function
    ''' <summary>
    ''' Recomputes the blank dimensions for pinion (0) or gear (1) and returns them through
    ''' value_arr, RcdplaneDistance, M and InvolutePlaneAngle. value_arr must already hold at least
    ''' seven elements. They are changed in place because the array object is shared with the
    ''' caller.
    ''' </summary>
    Public Function UpdateBlank(ByRef cPressureAngle As Double, ByRef cNumberofTeeth As Double, ByRef cOutsideDiameter As Double, ByRef cBaseDiameter As Double, ByRef cPitchDiameter As Double, ByRef cRootDiameter As Double, ByRef cGearWidth As Double, ByRef cToothRootRadius As Double, ByRef GearNumber As Short, ByVal cModelFlagV18 As Short, ByVal value_arr() As SEERModel.clsSpurGearModel.dim_array, ByRef RcdplaneDistance As Double, ByRef M As Double, ByRef InvolutePlaneAngle As Double)
        Dim ShaftAngle, PitchAngle_pinion, PitchAngle_gear As Double
        Dim NoofTeethP, NoofTeethG As Integer
        Dim Mod_coeff, OD1, FaceWidth As Double
        Dim PitchDiameter_pinion, PitchDiameter_gear, RadialAngleFactor As Double
        Dim RcdAddendum_gear, RstDedendum_pinion, RstDedendum_gear As Double
        Dim dist_pinion_gear, RcdSpiralAngle_gear, RcdSpiralAngle_pinion As Double
        Dim RstAngularSpiralPitch_g, RstAngularSpiralPitch_p As Double
        Dim PitchRadius, HalfLatA_rst, AddendumRadius_rcd, HalfLatB_rst, DedendumRadius_rcd As Double
        Dim FootRadiusRoot, FootRadiusTip, RootRadius_rcd_tip, RootRadius_rcd_root As Double
        Dim RadiusDifference, HeightBase_rcd, ARcdTip As Double

        ' Errors are caught and ignored. A failure partway through leaves outputs already set with
        ' their new values, and the rest keep the caller's values.
        Try
            ShaftAngle = BevelGear.ShaftAngle * 180 / Math.PI
            NoofTeethP = Me.BevelGear.NumberOfTeethP
            ' number of teeth in the pinion
            NoofTeethG = Me.BevelGear.NumberOfTeethG
            'number of teeth in the gear
            Mod_coeff = BevelGear.TanModuleP * 1000
            RcdAddendum_gear = Mod_coeff * 1.25
            ' FaceWidth comes from cGearWidth instead of BevelGear, so the caller passes it in the
            ' same millimetre scale as the values multiplied by 1000.
            FaceWidth = cGearWidth

            PitchDiameter_pinion = BevelGear.PitchDiameterP * 1000
            ' PitchDiaP variable stores pitch diameter of pinion
            PitchDiameter_gear = BevelGear.PitchDiameterG * 1000

            ' PitchDiaG variable stores pitch diameter of gear
            RadialAngleFactor = (NoofTeethG / NoofTeethP) + Math.Cos(ShaftAngle * (Math.PI / 180))
            PitchAngle_pinion = Math.Atan(Math.Sin(ShaftAngle * (Math.PI / 180)) / RadialAngleFactor) * (180 / Math.PI)
            PitchAngle_gear = ShaftAngle - PitchAngle_pinion
            dist_pinion_gear = PitchDiameter_gear / (2 * Math.Sin(PitchAngle_gear * Math.PI / 180))
            ' Angular offsets are arc length over slant length, turned into degrees without atan.
            ' In the earlier example: 3 / 67.08 x 57.296 = 2.56 and 3.75 / 67.08 x 57.296 = 3.20,
            ' close to the atan values in prepGetInvoluteCurve_SpiralBevelGear.
            RstAngularSpiralPitch_g = Mod_coeff / dist_pinion_gear * (180 / Math.PI)
            RstAngularSpiralPitch_p = RcdAddendum_gear / dist_pinion_gear * (180 / Math.PI)
            ' Adding the module offset gives alfa3 and subtracting the 1.25-module offset gives
            ' alfa1, for each member.
            RcdSpiralAngle_pinion = PitchAngle_pinion + RstAngularSpiralPitch_g
            RcdSpiralAngle_gear = PitchAngle_gear + RstAngularSpiralPitch_g
            RstDedendum_pinion = PitchAngle_pinion - RstAngularSpiralPitch_p
            RstDedendum_gear = PitchAngle_gear - RstAngularSpiralPitch_p


            If GearNumber = 0 Then
                PitchRadius = PitchDiameter_pinion / 2
                HalfLatA_rst = PitchRadius / (Math.Tan(PitchAngle_pinion * Math.PI / 180))
                AddendumRadius_rcd = Math.Sqrt(Math.Pow(PitchRadius, 2) + Math.Pow(HalfLatA_rst, 2))
                HalfLatB_rst = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(RcdAddendum_gear, 2))
                DedendumRadius_rcd = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(Mod_coeff, 2))
                FootRadiusRoot = HalfLatB_rst * Math.Sin(RstDedendum_pinion * Math.PI / 180)
                FootRadiusTip = HalfLatB_rst * Math.Cos(RstDedendum_pinion * Math.PI / 180)
                RootRadius_rcd_tip = HalfLatA_rst * Math.Sin(RcdSpiralAngle_pinion * Math.PI / 180)
                RootRadius_rcd_root = HalfLatA_rst * Math.Cos(RcdSpiralAngle_pinion * Math.PI / 180)
                RadiusDifference = (AddendumRadius_rcd - FaceWidth) * Math.Sin(PitchAngle_pinion * Math.PI / 180)
                HeightBase_rcd = (AddendumRadius_rcd - FaceWidth) * Math.Cos(PitchAngle_pinion * Math.PI / 180)
                OD1 = Me.BevelGear.MountingHoleDiameterP * 1000
                ' 90 degrees minus the gap between the pitch angle and alfa1: 90 - 3.20 = 86.80 in
                ' the example.
                InvolutePlaneAngle = 180 - (90 + (PitchAngle_pinion - RstDedendum_pinion))
            ElseIf GearNumber = 1 Then
                PitchRadius = PitchDiameter_gear / 2
                HalfLatA_rst = PitchRadius / (Math.Tan(PitchAngle_gear * Math.PI / 180))
                AddendumRadius_rcd = Math.Sqrt(Math.Pow(PitchRadius, 2) + Math.Pow(HalfLatA_rst, 2))
                HalfLatB_rst = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(RcdAddendum_gear, 2))
                DedendumRadius_rcd = Math.Sqrt(Math.Pow(AddendumRadius_rcd, 2) + Math.Pow(Mod_coeff, 2))
                FootRadiusRoot = HalfLatB_rst * Math.Sin(RstDedendum_gear * Math.PI / 180)
                FootRadiusTip = HalfLatB_rst * Math.Cos(RstDedendum_gear * Math.PI / 180)
                RootRadius_rcd_tip = HalfLatA_rst * Math.Sin(RcdSpiralAngle_gear * Math.PI / 180)
                RootRadius_rcd_root = HalfLatA_rst * Math.Cos(RcdSpiralAngle_gear * Math.PI / 180)
                RadiusDifference = (AddendumRadius_rcd - FaceWidth) * Math.Sin(PitchAngle_gear * Math.PI / 180)
                HeightBase_rcd = (AddendumRadius_rcd - FaceWidth) * Math.Cos(PitchAngle_gear * Math.PI / 180)
                OD1 = Me.BevelGear.MountingHoleDiameterG * 1000
                InvolutePlaneAngle = 180 - (90 + (PitchAngle_gear - RstDedendum_gear))
            End If

            Dim InvolModuleRcd As Double
            ' a3 is at least 3: a 2 mm module still writes 3, while a 4 mm module writes 4.
            If Mod_coeff < 3 Then
                InvolModuleRcd = 3
            Else
                InvolModuleRcd = Mod_coeff
            End If
            ' The slant length extended by the 1.25-module height, 67.18 in the example.
            RcdplaneDistance = HalfLatB_rst
            ' ARcdTip equals |AddendumRadius_rcd - FaceWidth|. M adds the 1.25-module height at
            ' right angles: sqrt(47.08^2 + 3.75^2) = 47.23.
            ARcdTip = Math.Sqrt(RadiusDifference ^ 2 + HeightBase_rcd ^ 2)
            M = Math.Sqrt(ARcdTip ^ 2 + RcdAddendum_gear ^ 2)  'calculate pointr M both for svc and in cone


            value_arr(0).dim_name = "a1"
            value_arr(0).dim_value = AddendumRadius_rcd
            value_arr(1).dim_name = "a2"
            value_arr(1).dim_value = FaceWidth
            value_arr(2).dim_name = "a3"
            value_arr(2).dim_value = InvolModuleRcd
            value_arr(3).dim_name = "a4"
            value_arr(3).dim_value = OD1 / 2

            If GearNumber = 0 Then
                value_arr(4).dim_name = "alfa1"
                value_arr(4).dim_value = RstDedendum_pinion
                value_arr(5).dim_name = "alfa2"
                value_arr(5).dim_value = PitchAngle_pinion
                value_arr(6).dim_name = "alfa3"
                value_arr(6).dim_value = RcdSpiralAngle_pinion
            ElseIf GearNumber = 1 Then
                value_arr(4).dim_name = "alfa1"
                value_arr(4).dim_value = RstDedendum_gear
                value_arr(5).dim_name = "alfa2"
                value_arr(5).dim_value = PitchAngle_gear
                value_arr(6).dim_name = "alfa3"
                value_arr(6).dim_value = RcdSpiralAngle_gear

            End If

        Catch excep As Exception

        End Try

    End Function


    ''' <summary>
    ''' With ShowForm False, the message list is still built and copied for the report; only the
    ''' dialog is skipped.
    ''' </summary>
    Private Sub OpenDisplayFailReasonsForm(Optional ByVal ShowForm As Boolean = True)

        ' Every runtime error below is skipped and execution continues at the next statement, so a
        ' lookup that fails leaves its message slot empty.
        On Error Resume Next
        Dim TempFailureStringArray() As String
        Dim FailReasonNumberstring As String
        Dim NumberArray() As String
        Dim FailureReasonNumbersArray() As String
        Dim SEERDisplayFormsObj As New SEERCommon.SEERDisplayForms("DTSEERV19") : Dim i As Integer
        FailReasonNumberstring = "##"

        'Extracts individual failure reason numbers from the 
        'FailureReasonNumbers string, till they are separated by ##
        If FailureReasonNumbers.Length() > 2 Then
            ' A leading ## is removed so that Split yields no empty first entry; "##3##5##3##"
            ' becomes "3##5##3##", which splits into 3, 5, 3 and a blank. Strings of two
            ' characters or fewer are kept only if numeric, and are otherwise replaced by 0.
            If String.Compare(FailureReasonNumbers.Substring(0, 2), FailReasonNumberstring) = 0 Then
                FailureReasonNumbers = FailureReasonNumbers.Substring(2)
            End If
        Else
            If Not IsNumeric(FailureReasonNumbers) Then
                FailureReasonNumbers = 0
            End If
        End If
        'At this point the FailureReasonNumbers ends with ## 
        'Each time the split function will give one extra blank row in the array FailureReasonNumbersArray()

        FailureReasonNumbersArray = Split(FailureReasonNumbers, FailReasonNumberstring)

        'Adding this subroutine to sort the failure strings wrt number and to avoid repetition  
        'as some failure strings occur repeatedly
        SortFailureStringsnumber(FailureReasonNumbersArray, TempFailureStringArray)

        'At this point the TempFailureStringArray() contains the failure numbers and repeatation also removed

        ReDim NumberArray(UBound(TempFailureStringArray))

        'Finds the error message corresponding to the failure reason numbers
        For i = 0 To UBound(TempFailureStringArray)
            ' Each number string is used as an index into ArrayFailReasons through implicit
            ' conversion; "3" picks ArrayFailReasons(3).
            NumberArray(i) = ArrayFailReasons(TempFailureStringArray(i))
        Next

        'Code addition for showing failure message immediately
        If ShowForm Then
            ' Shows the messages in a shared display form using this form's font, captions, list
            ' heading and close-button text.
            SEERDisplayFormsObj.DisplayFailReasons(Font_Name, Font_Size, DisplayFailureFormCaption, DisplayFailureFormListBoxHeading, NumberArray, ButtonClose)
        End If
        SEERDisplayFormsObj = Nothing

        'Because the TempFailureStringarray has only numbers as string it will be difficult and uninformative for report.
        ReDim FailReasonStringsForReport(UBound(NumberArray))
        ' The report keeps message texts, not numbers. The switch to the first tab happens whether
        ' or not the dialog was shown.
        Array.Copy(NumberArray, FailReasonStringsForReport, NumberArray.Length)
        TabControl1.SelectTab(0)
    End Sub

    ''' <summary>
    ''' Removes repeats and keeps each string at its first position; no ordering is applied.
    ''' Example: 3, 5, 3, blank gives 3, 5. The scan covers unfilled slots, which hold Nothing, and
    ''' VB's = treats Nothing as equal to an empty string, so the blank left by a trailing ## counts
    ''' as a repeat. SourceArray needs at least one element.
    ''' </summary>
    Private Sub SortFailureStringsnumber(ByVal SourceArray() As String, ByRef sortedArray() As String)
        ReDim sortedArray(UBound(SourceArray))
        sortedArray(0) = SourceArray(0)
        Dim i, j As Integer
        Dim n As Short = 1
        'Finding the string nos. which are repeated
        For i = 1 To UBound(SourceArray)
            For j = 0 To UBound(sortedArray)
                If SourceArray(i) = sortedArray(j) Then
                    Exit For
                End If
            Next
            'After the above loop is completed, the control is in the last +1 of the repeated nos array
            'At this time the value of j gives the last/highest repetation .
            'So when the highest repetation is found( having visited all loops) this number( j ) is given to the failurestrings to be copied and finally used for displaying fail reasonms.
            If j = UBound(sortedArray) + 1 Then
                sortedArray(n) = SourceArray(i)
                n = n + 1
            End If
        Next i
        ' Shrinks to the n unique entries; n is at least 1.
        ReDim Preserve sortedArray(n - 1)
    End Sub


    ''' <summary>
    ''' Opens the material dialog preloaded with the current stresses and material choices. On OK
    ''' the choices and stresses go back into BevelGear and the stored indices; otherwise only the
    ''' modulus fields below change.
    ''' </summary>
    Private Sub btnMaterial_Click(sender As Object, e As EventArgs) Handles btnMaterial.Click
        Dim i As Short
        Dim MatObj As frmBevelGearMaterial = New frmBevelGearMaterial

        MatObj.txtBendingStress1.Text = CStr(regionalObj.FormatNumber(BevelGear.BendingStress1, ""))
        MatObj.txtContactStress1.Text = CStr(regionalObj.FormatNumber(BevelGear.ContactStress1, ""))
        MatObj.txtBendingStress2.Text = CStr(regionalObj.FormatNumber(BevelGear.BendingStress2, ""))
        MatObj.txtContactStress2.Text = CStr(regionalObj.FormatNumber(BevelGear.ContactStress2, ""))
        MatObj.comboSelectMaterial.Items.Clear()
        MatObj.comboSelectMaterial2.Items.Clear()
        For i = 0 To UBound(ArrayMaterial)
            MatObj.comboSelectMaterial.Items.Add(ArrayMaterial(i))
            MatObj.comboSelectMaterial2.Items.Add(ArrayMaterial(i))
        Next i
        ' Both modulus fields are reset to the fixed 206000, formatted for the region, every time
        ' the dialog opens, whichever button is then pressed.
        modOfElasticityP = CStr(regionalObj.FormatNumber(206000, ""))
        modOfElasticityG = CStr(regionalObj.FormatNumber(206000, ""))
        ' SelectedIndex accepts only -1 or an index within ArrayMaterial, so the stored mat1ID and
        ' mat2ID must stay in that range.
        MatObj.comboSelectMaterial.SelectedIndex = mat1ID
        MatObj.comboSelectMaterial2.SelectedIndex = mat2ID
        If (MatObj.ShowDialog() = Windows.Forms.DialogResult.OK) Then
            ' btnCreate is disabled as soon as new material data is accepted.
            btnCreate.Enabled = False
            mat1ID = MatObj.comboSelectMaterial.SelectedIndex
            mat2ID = MatObj.comboSelectMaterial2.SelectedIndex
            BevelGear.BendingStress1 = Convert.ToDouble(MatObj.txtBendingStress1.Text)
            BevelGear.BendingStress2 = Convert.ToDouble(MatObj.txtBendingStress2.Text)
            BevelGear.ContactStress1 = Convert.ToDouble(MatObj.txtContactStress1.Text)
            BevelGear.ContactStress2 = Convert.ToDouble(MatObj.txtContactStress2.Text)
        End If
        MatObj.Dispose()
    End Sub
End Class
End Namespace
