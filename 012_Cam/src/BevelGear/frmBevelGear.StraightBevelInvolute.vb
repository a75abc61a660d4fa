' Prepares straight bevel gear tooth geometry for the form, with GearNumber 0 selecting the pinion
' and 1 the gear. The older routine converts the shared BevelGear dimensions into back-cone radii
' in millimetres. It then sets values declared outside it, such as CircularPitch, ToothRootThk,
' RootChordLength, AR and the face angles. The newer routine derives cone angles and cone
' distance, fills an eight-entry dimension table, samples involute flank points at two sections
' and hands them to RSE_BevelGear_Straight, then copies the returned feature names into
' modIOVariables. Both return 0 on success and 1 when an exception is caught.
Option Strict Off
Option Explicit On

Imports System.Math
Imports PriteRa
Imports SEERModel
Imports SEERModel.clsSpurGearModel

Namespace BevelGear
Partial Friend Class frmBevelGear
	Inherits System.Windows.Forms.Form
    
    '********************************************************************************
    '* Procedure Name: prepGetInvoluteCurve_BevelGear_Old                           *
    '*                                                                              *
    '* Purpose: This procedure prepares data to get involute curve coordinates     *
    '*          of straight bevel gear.                                             *
    '*                                                                              *
    '********************************************************************************
    Private Function prepGetInvoluteCurve_BevelGear_Old(ByRef cPressureAngle As Double, ByRef cNumberofTeeth As Double, ByRef cOutsideDiameter As Double, ByRef cBaseDiameter As Double, ByRef cPitchDiameter As Double, ByRef cRootDiameter As Double, ByRef cGearWidth As Double, ByRef cToothRootRadius As Double, ByRef GearNumber As Short, ByVal cModelFlagV18 As Short) As Integer
        ' Works on the back-cone equivalent spur gear of the member chosen by GearNumber. Its
        ' results go to values declared outside this method: CircularPitch, ToothRootThk,
        ' RootChordLength, AR, ToothBottomClearance, FaceAngleP and FaceAngleG. The later cone
        ' blocks build the offsets R1 to R4 and related lengths from the plain diameters.
        Dim StBevelGearParm As clsBevelGearC.Struct_BevelGearInputs
        Dim Gamma As Double
        Dim BaseDiamater As Double
        Dim OutsideDiamater As Double
        Dim StAng As Double
        Dim InvAng1 As Double
        Dim HalfToothRadAngle As Double
        Dim Ang As Double
        Dim Alfa As Double
        Dim RadiusA As Double
        Dim ArrDim5(5000) As Double
        Dim ModelTable(6) As dim_array
        Dim CSpurGear As New clsSpurGearModel
        Dim KC As Short
        Dim KR As Short
        Dim BB As Double
        Dim InvAngStep As Double
        Dim AlfaStep As Double
        Dim KP As Short
        Dim nPts As Double
        Dim YY As Double
        Dim PitchDiameter As Double
        Dim FBC As Double
        Dim Theta As Double
        Dim RootDiamater As Double
        Dim Zp2 As Double
        Dim Zg2 As Double
        Dim Zp1 As Double
        Dim Zg1 As Double
        Dim ap2 As Double
        Dim ap1 As Double
        Dim ap As Double
        Dim ag As Double
        Dim PinionMountHoleDia As Double
        Dim GearMountHoleDia As Double
        Dim Annuli As Double
        Dim ag2 As Double
        Dim ag1 As Double
        Dim cg1 As Double
        Dim ch1 As Double
        Dim cg2 As Double
        Dim ch2 As Double
        Dim AL2P As Double
        Dim AL2G As Double
        Dim AL3P As Double
        Dim AL3G As Double
        Dim XK1B As Double
        Dim YK1B As Double
        Dim XK1C As Double
        Dim AO1GP As Double
        Dim AO1GG As Double
        Dim AO3FP As Double
        Dim AO3HP As Double
        Dim AO3FG As Double
        Dim AO3HG As Double
        Dim XP0 As Double
        Dim ZP0 As Double
        Dim XP2 As Double
        Dim YP2 As Double
        Dim YP1 As Double
        Dim YK2 As Double
        Dim XG1 As Double
        Dim YG1 As Double
        Dim BetaBar As Double
        Dim XP4 As Double
        Dim PinionPitchCone As Double
        Dim GearPitchCone As Double
        Dim AO21 As Double
        Dim AO22 As Double
        Dim AH11 As Double
        Dim AJ11 As Double
        Dim AH12 As Double
        Dim AJ12 As Double
        Dim AL4 As Double
        Dim AM21 As Double
        Dim AM22 As Double
        Dim PinionRootCone As Double
        Dim GearRootCone As Double
        Dim R1 As Double
        Dim R2 As Double
        Dim R3 As Double
        Dim R4 As Double
        Dim AL As Double
        Dim Rapg As Double
        Dim XORoot As Double
        Dim RadiusRootEnd As Double
        Dim ThK As Double
        Dim YOll As Double
        Dim TipAllowance As Double

        Try
            ' The result starts at 0 and only the Catch sets 1, so an exception from the array or
            ' arithmetic work below is reported as failure rather than propagated.
            prepGetInvoluteCurve_BevelGear_Old = 0

            Gamma = StBevelGearParm.ShaftAngle

            Dim MiddleModuleInMM As Double
            Dim ModuleInMM As Double
            'gear scale data define
            ModuleInMM = BevelGear.TanModuleP * 1000.0# 'get module value
            ' Involute function inv(α) = tan α − α, so cPressureAngle must be in radians; for 20°
            ' (0.3491 rad) FBC ≈ 0.01490.
            FBC = Tan(cPressureAngle) - cPressureAngle

            Dim PinionPitDia As Double
            Dim GearPitDia As Double
            Dim PinionRootDia As Double
            Dim GearRootDia As Double
            Dim nPtgx As Double
            Dim XP3 As Double
            Dim YP3 As Double
            Dim ZP3 As Double
            Dim PitchDia2 As Double

            ' Each branch divides the member's diameters by cos of its pitch angle (degrees) and
            ' by 2, giving radii of the back-cone equivalent gear despite the Diamater names; a 40
            ' mm pitch diameter at 26.565° gives 40/0.8944/2 ≈ 22.36. Any non-zero GearNumber
            ' takes the gear branch.
            If GearNumber = 0 Then 'pinion
                ' Formative tooth count z/cos δ; 20 teeth at 26.565° gives about 22.36.
                nPtgx = cNumberofTeeth / Cos(PitchAngleP * (PI / 180))
                OutsideDiamater = BevelGear.OutsideDiameterP * 1000.0# / Cos(PitchAngleP * (PI / 180)) / 2
                PitchDiameter = BevelGear.PitchDiameterP * 1000.0# / Cos(PitchAngleP * (PI / 180)) / 2
                BaseDiamater = BevelGear.BaseDiameterP * 1000.0# / Cos(PitchAngleP * (PI / 180)) / 2
                RootDiamater = BevelGear.RootDiameterP * 1000.0# / Cos(PitchAngleP * (PI / 180)) / 2

                '*********************************************************
                ' Get ToothRootThk and curve length for CircularBevelGearAddin
                '*********************************************************
                CircularPitch = PI * (2 * PitchDiameter) / nPtgx
                ' Tooth thickness on the base circle from s_b = d·cos α·(s/d + inv α), with d =
                ' 2·PitchDiameter and pitch-circle thickness s taken as half of CircularPitch.
                ' With radius 22.36 and 22.36 formative teeth, CircularPitch ≈ 6.283, s/d ≈
                ' 0.0702, and the result ≈ 44.72·0.9397·0.0851 ≈ 3.58.
                ToothRootThk = 2 * PitchDiameter * Cos(cPressureAngle) * (CircularPitch / 2 / (2 * PitchDiameter) + FBC)

                ' When the root circle lies outside the base circle, the base value is lifted 0.2
                ' module beyond the root to leave a fillet band; the later BB ratios depend on
                ' this value, and a ratio above 1 makes Sqrt return NaN rather than throw.
                If RootDiamater > BaseDiamater Then
                    BaseDiamater = RootDiamater + (0.2 * ModuleInMM)  'Make the fillet region
                End If

                'Get the Curve Length for CircularBevelGearAddin
                RootChordLength = RootDiamater * (360 / nPtgx * (PI / 180))
            Else
                ' Same conversion for the gear using PitchAngleG; PitchDia2 below is computed by
                ' the same expression as PitchDiameter.
                nPtgx = cNumberofTeeth / Cos(PitchAngleG * (PI / 180))
                OutsideDiamater = BevelGear.OutsideDiameterG * 1000.0# / Cos(PitchAngleG * (PI / 180)) / 2
                PitchDiameter = BevelGear.PitchDiameterG * 1000.0# / Cos(PitchAngleG * (PI / 180)) / 2
                BaseDiamater = BevelGear.BaseDiameterG * 1000.0# / Cos(PitchAngleG * (PI / 180)) / 2
                RootDiamater = BevelGear.RootDiameterG * 1000.0# / Cos(PitchAngleG * (PI / 180)) / 2

                '*********************************************************
                ' Get ToothRootThk and curve length for CircularBevelGearAddin
                '*********************************************************
                CircularPitch = PI * (2 * PitchDiameter) / nPtgx

                'ToothRootThk at pitch diameter
                PitchDia2 = BevelGear.PitchDiameterG * 1000.0# / Cos(PitchAngleG * (PI / 180)) / 2
                ' Same base-circle thickness formula as the pinion branch, built on PitchDia2.
                ToothRootThk = 2 * PitchDia2 * Cos(cPressureAngle) * (CircularPitch / 2 / (2 * PitchDia2) + FBC)

                If RootDiamater > BaseDiamater Then
                    BaseDiamater = RootDiamater + (0.2 * ModuleInMM)  'Make the fillet region
                End If

                'Get the Curve Length for CircularBevelGearAddin
                RootChordLength = RootDiamater * (360 / nPtgx * (PI / 180))
            End If

            ' The involute sweep is split into 5 steps; the loop below runs KP from 0 to nPts
            ' inclusive, so it visits 6 points.
            nPts = 5 'Default is 5 Points

            ' Whole depth of 2.25 module, projected onto the BetaBar direction further down as ap,
            ' ap1, ap2 and ag.
            Annuli = 2.25 * ModuleInMM

            Dim iptx As Short
            ' Zeros all 5001 slots of ArrDim5 through KC, which starts at 0 as an unassigned
            ' Short; KC is reset to 0 before the point loop reuses it.
            For iptx = 0 To 5000
                ArrDim5(KC) = 0
                KC = KC + 1
            Next iptx

            BB = ToothRootThk / 2 / BaseDiamater
            ' Atan(−x/√(1−x²)) + 2·Atan(1) is arccos x, so StAng = 90 − acos(BB) in degrees, the
            ' angle whose sine is half the base tooth thickness over the base radius.
            StAng = 90 - (Atan(-BB / Sqrt(-BB * BB + 1)) + 2 * Atan(1)) * (180 / PI)

            ' The tip radius is enlarged by 5% so the last sample lies slightly past the tip; Alfa
            ' is then acos(rb/(1.05·ro)) in degrees, the pressure angle at that radius.
            TipAllowance = 0.05 * OutsideDiamater
            BB = BaseDiamater / (OutsideDiamater + TipAllowance)
            Alfa = (Atan(-BB / Sqrt(-BB * BB + 1)) + 2 * Atan(1)) * (180 / PI)

            ' Both the end angle and its involute (converted to degrees) are split into nPts equal
            ' steps for the point loop.
            AlfaStep = Alfa / nPts

            InvAng1 = Tan(Alfa * (PI / 180)) - Alfa * (PI / 180)

            InvAng1 = InvAng1 * (180 / PI)

            InvAngStep = InvAng1 / nPts

            'Make 1st Involute Curve
            InvAng1 = 0
            ' Running angles and counters restart here; per pass KP advances by 1 and KC and KR by
            ' 2, one X,Y pair each.
            Alfa = 0
            KP = 0
            KC = 0 ' Array index
            KR = 0

            XORoot = Cos(StAng * (PI / 180))
            RadiusRootEnd = ToothRootThk / 2
            BB = ToothRootThk / 2 / BaseDiamater
            ' Half the base tooth thickness as an angle, the same arccos idiom applied to the
            ' ratio used for StAng.
            HalfToothRadAngle = (Atan(-BB / Sqrt(-BB * BB + 1)) + 2 * Atan(1)) * (180 / PI)

            ' Now compute all the involute points
            Do While KP <= nPts
                ' Each pass rolls Alfa forward by AlfaStep and refreshes its involute only while
                ' OutsideDiamater exceeds the base value. OutsideDiamater is then replaced by
                ' √(rb² + YY²), the centre distance of a point whose unwrapped arc length is YY.
                If OutsideDiamater > BaseDiamater Then
                    InvAng1 = Tan(Alfa * (PI / 180)) - Alfa * (PI / 180)
                    InvAng1 = InvAng1 * (180 / PI)
                End If
                YY = BaseDiamater * ((Alfa + InvAng1) * (PI / 180))
                OutsideDiamater = (BaseDiamater ^ 2 + YY ^ 2) ^ 0.5
                Theta = Tan(Alfa * (PI / 180)) - Alfa * (PI / 180)
                If OutsideDiamater > BaseDiamater Then
                    ' Law of cosines on the base radius, the point radius and the involute angle
                    ' between them gives the chord RadiusA from the involute start to the current
                    ' point; it is 0 when the point is not outside the base circle.
                    RadiusA = (BaseDiamater ^ 2 + OutsideDiamater ^ 2 - 2 * BaseDiamater * OutsideDiamater * Cos(InvAng1 * (PI / 180))) ^ 0.5
                Else
                    RadiusA = 0
                End If
                If RadiusA <> 0 Then
                    ' Law of cosines again, solved for the angle at the base-circle end and
                    ' measured from the half-tooth angle; when RadiusA is 0 the previous Ang is
                    ' kept.
                    BB = (BaseDiamater ^ 2 + RadiusA ^ 2 - OutsideDiamater ^ 2) / (2 * BaseDiamater * RadiusA)
                    Ang = (Atan(-BB / Sqrt(-BB * BB + 1)) + 2 * Atan(1)) * (180 / PI)
                    Ang = Ang - HalfToothRadAngle
                End If
                ThK = CircularPitch / 2 / (2 * PitchDiameter)
                YOll = Sin((180 - Ang) * (PI / 180))
                InvAng1 = InvAng1 + InvAngStep
                Alfa = Alfa + AlfaStep
                KP = KP + 1
                KC = KC + 2
                KR = KR + 2
            Loop

            ' Six passes leave KC at 12, so AR = (12 − 2)/2 + 1 = 6, one per sampled point.
            AR = (KC - 1 - 1) / 2 + 1
            ' Radial gap between the possibly lifted base value and the root, scaled by 1/1000; it
            ' is non-zero whenever the two differ, which includes every case where the fillet lift
            ' ran.
            ToothBottomClearance = (BaseDiamater - RootDiamater) / 1000
            ' Now make array size equal
            KC = 0
            If ToothBottomClearance <> 0 Then
                KC = KC + 2
                KR = KR - 2
            End If
            Do
                KR = KR - 2
            Loop While KR >= 0

            ' Plain diameters in millimetres, not back-cone radii, feed the cone-offset
            ' calculations that follow.
            MiddleModuleInMM = BevelGear.NormalModuleMiddlePlane * 1000.0#
            PinionPitDia = BevelGear.PitchDiameterP * 1000.0#
            GearPitDia = BevelGear.PitchDiameterG * 1000.0#
            PinionRootDia = BevelGear.RootDiameterP * 1000.0#
            GearRootDia = BevelGear.RootDiameterG * 1000.0#
            PinionMountHoleDia = BevelGear.MountingHoleDiameterP * 1000.0#
            GearMountHoleDia = BevelGear.MountingHoleDiameterG * 1000.0#

            ' Face angle is the pitch angle plus the addendum angle, in the same degree units.
            FaceAngleP = PitchAngleP + AddendumAngleP
            If Gamma < 90 Then
                FaceAngleG = PitchAngleG + AddendumAngleG
            Else
                FaceAngleG = PitchAngleG + AddendumAngleG
            End If

            ' Sine and cosine parts of each pitch-cone length along its face-angle direction,
            ' pinion in the P terms and gear in the G terms.
            Zp2 = PinionPitchCone * Sin(FaceAngleP * (PI / 180))
            Zg2 = GearPitchCone * Sin(FaceAngleG * (PI / 180))
            Zp1 = PinionPitchCone * Cos(FaceAngleP * (PI / 180))
            Zg1 = GearPitchCone * Cos(FaceAngleG * (PI / 180))
            ' Pitch radius over cos of the pitch angle is the back-cone radius of each member.
            AL = PinionPitDia / 2 / Cos(PitchAngleP * (PI / 180))
            Rapg = GearPitDia / 2 / Cos(PitchAngleG * (PI / 180))

            ' BetaBar is the complement of the selected pitch angle; 26.565° gives 63.435°.
            If GearNumber = 0 Then
                BetaBar = 90 - PitchAngleP
            Else
                BetaBar = 90 - PitchAngleG
            End If

            ' The 2.25-module depth and a fixed 5 mm length are projected by sine and cosine of
            ' BetaBar, while the root radii are divided by cos BetaBar.
            ap2 = Annuli * Sin(BetaBar * (PI / 180))
            ap1 = Annuli * Sin(BetaBar * (PI / 180))
            ap = Annuli * Cos(BetaBar * (PI / 180))
            ag = Annuli * Cos(BetaBar * (PI / 180))
            ag2 = 5 * Sin(BetaBar * (PI / 180))
            ag1 = 5 * Sin(BetaBar * (PI / 180))
            cg1 = 5 * Cos(BetaBar * (PI / 180))
            ch1 = 5 * Cos(BetaBar * (PI / 180))
            cg2 = PinionRootDia / 2 / Cos(BetaBar * (PI / 180))
            ch2 = GearRootDia / 2 / Cos(BetaBar * (PI / 180))

            ' Pinion offsets in metres: XP4 is the root radius, YK the step from root radius to
            ' mounting-hole radius, and XK1B/YK1B and XK1C/YK1C two corner points whose absolute
            ' values in millimetres land in R1 to R4.
            If GearNumber = 0 Then
                XP4 = PinionRootDia / 2
                XP0 = 0
                ZP0 = 0
                XP2 = ag2 / 1000
                YP2 = -(cg1 / 1000)
                ' With a 37 mm root diameter and a 20 mm hole, YK = (18.5 − 10)/1000 = 0.0085.
                Dim YK As Double = (XP4 - PinionMountHoleDia / 2) / 1000
                YP1 = YP2
                YK2 = YK
                XG1 = Zp1 / 1000
                YG1 = Zp2 / 1000
                AO21 = (Zp2 - ap2) / 1000
                AO22 = (ap + Zp1) / 1000
                AH11 = -ap2 / 1000
                AJ11 = ap / 1000
                PinionRootCone = BevelGear.RootDiameterP
                ' Axial run from the root radius along the root cone, whose angle is pitch angle
                ' minus dedendum angle.
                AL4 = XP4 * Tan((90 - (PitchAngleP - DedendumAngleP)) * (PI / 180)) / 1000
                AM21 = DedendumAngleP
                ' AL2P is the radial step from root radius to pitch radius, and AL3P its rise
                ' along the BetaBar slope.
                AL2P = (PinionPitDia / 2 - XP4) / 1000
                AL3P = AL2P * Tan((90 - BetaBar) * (PI / 180))
                XP3 = (XP2 - XP0) * 1000
                YP3 = (YK - XP2) * 1000
                ZP3 = -(YG1 - YK2) * 1000
                ' X and Y offsets minus the Z offset, back in metres; the face-angle tangent and
                ' the cosine ratio split it into the horizontal and vertical parts AO3FP and
                ' AO3HP.
                Dim AO1C As Double = (XP3 + YP3 - ZP3) / 1000
                AO1GP = AO1C * Tan((90 - FaceAngleP) * (PI / 180))
                Dim AO3C As Double = AO1C / Cos((90 - FaceAngleP) * (PI / 180)) * Cos((90 - FaceAngleP + (90 - BetaBar)) * (PI / 180))
                AO3FP = AO3C * Cos((90 - BetaBar) * (PI / 180))
                AO3HP = AO3C * Sin((90 - BetaBar) * (PI / 180))
                XK1B = -AL2P
                YK1B = AL3P
                XK1C = AO1C - AO3FP - AL2P
                Dim YK1C As Double = AO1GP + AO3HP + AL3P
                ' R1 to R4 keep the corner distances in millimetres as positive values whatever
                ' their sign.
                R1 = Abs(XK1B * 1000)
                R2 = Abs(YK1B * 1000)
                R3 = Abs(XK1C * 1000)
                R4 = Abs(YK1C * 1000)
            ElseIf GearNumber = 1 Then
                XP4 = GearRootDia / 2
                XP0 = 0
                ZP0 = 0
                XP2 = ag1 / 1000
                YP2 = -(ch1 / 1000)
                Dim YK As Double = (XP4 - GearMountHoleDia / 2) / 1000
                YP1 = YP2
                YK2 = YK
                XG1 = Zg1 / 1000
                YG1 = Zg2 / 1000
                AO21 = (Zg2 - ap1) / 1000
                AO22 = (ag + Zg1) / 1000
                AH12 = -ap1 / 1000
                AJ12 = ag / 1000
                GearRootCone = BevelGear.RootDiameterG
                AL4 = XP4 * Tan((90 - (PitchAngleG - DedendumAngleG)) * (PI / 180)) / 1000
                AM22 = DedendumAngleG
                AL2G = (GearPitDia / 2 - XP4) / 1000
                AL3G = AL2G * Tan((90 - BetaBar) * (PI / 180))
                XP3 = (XP2 - XP0) * 1000
                YP3 = (YK - XP2) * 1000
                ZP3 = -(YG1 - YK2) * 1000
                Dim AO1C As Double = (XP3 + YP3 - ZP3) / 1000
                AO1GG = AO1C * Tan((90 - FaceAngleG) * (PI / 180))
                Dim AO3C As Double = AO1C / Cos((90 - FaceAngleG) * (PI / 180)) * Cos((90 - FaceAngleP + BetaBar) * (PI / 180))
                AO3FG = AO3C * Cos((90 - BetaBar) * (PI / 180))
                AO3HG = AO3C * Sin((90 - BetaBar) * (PI / 180))
                XK1B = -AL2G
                YK1B = AL3G
                XK1C = AO1C - AO3FG - AL2G
                Dim YK1C As Double = AO1GG + AO3HG + AL3G
                R1 = Abs(XK1B * 1000)
                R2 = Abs(YK1B * 1000)
                R3 = Abs(XK1C * 1000)
                R4 = Abs(YK1C * 1000)
            End If

            prepGetInvoluteCurve_BevelGear_Old = 0
        Catch ex As Exception
            prepGetInvoluteCurve_BevelGear_Old = 1
        End Try
    End Function

    '********************************************************************************
    '* Procedure Name: prepGetInvoluteCurve_StraightBevelGear                       *
    '*                                                                              *
    '* Purpose: This procedure prepares data to get involute curve coordinates     *
    '*          of straight bevel gear.                                             *
    '*                                                                              *
    '********************************************************************************
    Private Function prepGetInvoluteCurve_StraightBevelGear(ByRef cPressureAngle As Double, ByRef cNumberofTeeth As Double, ByRef cOutsideDiameter As Double, ByRef cBaseDiameter As Double, ByRef cPitchDiameter As Double, ByRef cRootDiameter As Double, ByRef cGearWidth As Double, ByRef cToothRootRadius As Double, ByRef GearNumber As Short, ByVal cModelFlagV18 As Short) As Integer
        ' Derives the cone geometry from the shaft angle and both tooth counts. It then samples
        ' involute flanks at one section outside the big end and one inside the small end, and
        ' passes them with the dimension table to RSE_BevelGear_Straight. cNumberofTeeth sets the
        ' angular pitch used to turn each flank.
        Dim MySystemNames As clsSpurGearModel.SystemNames
        Dim RootDimZ As Double
        Dim AO1G As Double
        Dim YP1 As Double
        Dim ZP1 As Double
        Dim v2 As Double
        Dim MinFilAdj As Double
        Dim MaxFilAdj As Double
        Dim cPitchCircleRadius As Double
        Dim FormativeTeeth As Double
        Dim PitchDia1 As Double
        Dim BaseDia1 As Double
        Dim RootDia1 As Double
        Dim PitchDia2 As Double
        Dim BaseDia2 As Double
        Dim RootDia2 As Double
        Dim MyStBevelGear As New clsSpurGearModel
        ' Eight named dimensions, indexes 0 to 7, handed to the model call with the point arrays.
        Dim BevelGearModel(7) As dim_array
        Dim rtrnval As Short

        Try
            ' Point buffers for the big-end and small-end flanks: slots 0 and 1 hold the root
            ' point, X,Y pairs follow from slot 2, and each is trimmed to PtIndex entries before
            ' the model call.
            Dim ArrDim5(1001) As Double
            Dim ArrDim6(1001) As Double
            Dim ShaftAngle_Deg As Double
            Dim PlaneDistance4 As Double
            Dim PlaneDistance5 As Double
            Dim BevelGearAngle1 As Double
            Dim add3 As Double
            Dim theta1 As Double
            Dim BevelGearAngle3 As Double
            Dim add6 As Double
            Dim theta3 As Double
            Dim PinionNumberOfTeeth As Integer
            Dim GearNumberOfTeeth As Double
            Dim fillet As Double
            Dim rim As Double
            Dim ang3 As Double
            Dim ang4 As Double
            Dim add1 As Double
            Dim add4 As Double
            Dim add5 As Double
            Dim GearWidth As Double
            Dim Ang As Double
            Dim Ang1 As Double
            Dim OuterRad As Double
            Dim ValP As Double
            Dim BaseRadius As Double
            Dim m As Double
            Dim FixedAngle As Double
            Dim ChordalThk As Double
            ' Flanks are sampled from roll 0 to 60 in steps of 5, giving 13 points and 26 values,
            ' so PtIndex ends at 28.
            Dim MaxRollAngle As Double = 60
            Dim temp As Double
            Dim This_Radius_Invalid As Boolean = False
            Dim RootDimY As Double
            Dim FirstTop As Double
            Dim AO1H As Double
            Dim AO4C As Double
            Dim AO4D As Double
            Dim ang5 As Double
            Dim HalfChordalThk As Double

            'Draw part 1
            ShaftAngle_Deg = BevelGear.ShaftAngle * 180 / PI
            PinionNumberOfTeeth = BevelGear.NumberOfTeethP
            GearNumberOfTeeth = BevelGear.NumberOfTeethG

            m = BevelGear.TanModuleP * 1000 'get module value
            ' GearScale.Scale is keyed by the pinion tooth count for both members; fillet is the
            ' PinionAddendum factor times the module, and rim the WholeDepth factor times the
            ' module less fillet.
            Dim ScaleTable As Dictionary(Of String, Double) = GearScale.Scale(BevelGear.NumberOfTeethP)
            fillet = ScaleTable("PinionAddendum") * m
            rim = ScaleTable("WholeDepth") * m - fillet
            GearWidth = BevelGear.FaceWidthP * 1000
            PlaneDistance4 = BevelGear.PitchDiameterP * 1000
            PlaneDistance5 = BevelGear.PitchDiameterG * 1000
            ' BevelGear.ShaftAngle was converted from radians to degrees above. Pinion pitch angle
            ' from tan δp = sin Σ / (zg/zp + cos Σ), and the gear's is Σ − δp. For Σ = 90° with 20
            ' and 40 teeth, add7 ≈ 2, add3 = atan(0.5) ≈ 26.565° and add6 ≈ 63.435°.
            Dim add7 As Double = GearNumberOfTeeth / PinionNumberOfTeeth + Math.Cos(ShaftAngle_Deg * (PI / 180))
            add3 = Math.Atan(Math.Sin(ShaftAngle_Deg * (PI / 180)) / add7) * (180 / PI)
            add6 = ShaftAngle_Deg - add3
            ' Outer cone distance is the gear pitch diameter over 2·sin δg; 80 mm at 63.435° gives
            ' 80/(2·0.8944) ≈ 44.72.
            add1 = PlaneDistance5 / (2 * Math.Sin(add6 * PI / 180))
            ' add5 and add4 are the apex angles of rim and fillet over the cone distance; with rim
            ' 2.5 and fillet 2 they are about 3.200° and 2.561°. The theta values add add4 to the
            ' pitch angle, and the BevelGearAngle values subtract add5, e.g. 29.126° and 23.365°.
            add5 = Math.Atan(rim / add1) * 180 / PI
            add4 = Math.Atan(fillet / add1) * 180 / PI
            theta1 = add3 + add4
            theta3 = add6 + add4
            BevelGearAngle1 = add3 - add5
            BevelGearAngle3 = add6 - add5

            ' The pitch radius and its axial distance ValP = r/tan δ give the cone distance
            ' RootDimZ by Pythagoras; for the pinion, 20/tan 26.565° = 40 and √(20² + 40²) ≈
            ' 44.72. A GearNumber other than 0 or 1 skips both branches and leaves these values at
            ' zero.
            If GearNumber = 0 Then
                RootDimY = PlaneDistance4 / 2.0#
                ValP = RootDimY / Math.Tan(add3 * PI / 180.0#)
                RootDimZ = Math.Sqrt(RootDimY ^ 2 + ValP ^ 2)
                OuterRad = Math.Sqrt(RootDimZ ^ 2 + rim ^ 2)
                FirstTop = Math.Sqrt(RootDimZ ^ 2 + fillet ^ 2)
                ' OuterRad is the slant from the apex to the rim-depth point. Its sine and cosine
                ' on the root angle (AO1G, AO1H) and on the face angle (AO4C, AO4D) give radial
                ' and axial reaches, and AO1G caps Ext_rad further down.
                AO1G = OuterRad * Math.Sin(BevelGearAngle1 * PI / 180)
                AO1H = OuterRad * Math.Cos(BevelGearAngle1 * PI / 180)
                AO4C = OuterRad * Math.Sin(theta1 * PI / 180)
                AO4D = OuterRad * Math.Cos(theta1 * PI / 180)
                ' YP1 and ZP1 place the inner end of the face GearWidth nearer the apex, so Ang1
                ' below equals |RootDimZ − GearWidth|.
                YP1 = (RootDimZ - GearWidth) * Math.Sin(add3 * PI / 180)
                ZP1 = (RootDimZ - GearWidth) * Math.Cos(add3 * PI / 180)
                ' Mounting-hole diameter in millimetres; half of it becomes a4 and the lower bound
                ' for Ext_rad.
                v2 = BevelGear.MountingHoleDiameterP * 1000
            ElseIf GearNumber = 1 Then
                RootDimY = PlaneDistance5 / 2
                ValP = RootDimY / Math.Tan(add6 * PI / 180.0#)
                RootDimZ = Math.Sqrt(RootDimY ^ 2 + ValP ^ 2)
                OuterRad = Math.Sqrt(RootDimZ ^ 2 + rim ^ 2)
                FirstTop = Math.Sqrt(RootDimZ ^ 2 + fillet ^ 2)
                AO1G = OuterRad * Math.Sin(BevelGearAngle3 * PI / 180)
                AO1H = OuterRad * Math.Cos(BevelGearAngle3 * PI / 180)
                AO4C = OuterRad * Math.Sin(theta3 * PI / 180)
                AO4D = OuterRad * Math.Cos(theta3 * PI / 180)
                YP1 = (RootDimZ - GearWidth) * Math.Sin(add6 * PI / 180)
                ZP1 = (RootDimZ - GearWidth) * Math.Cos(add6 * PI / 180)
                v2 = BevelGear.MountingHoleDiameterG * 1000
            End If

            Dim add2 As Double = fillet
            ' Ang and Ang1 are the outer and inner cone distances passed to the model call; 44.72
            ' with a 12 mm width gives Ang1 ≈ 32.72.
            Ang = RootDimZ
            Ang1 = Math.Sqrt(YP1 ^ 2 + ZP1 ^ 2)
            ' Module scaled to the inner end by cone distance, m·(add1 − width)/add1, e.g.
            ' 2·32.72/44.72 ≈ 1.463; ang3 and ang4 split that size into the GearAddendum part and
            ' the rest of the whole depth.
            FixedAngle = m * ((add1 - GearWidth) / add1)
            ang3 = ScaleTable("GearAddendum") * FixedAngle
            ang4 = ScaleTable("WholeDepth") * FixedAngle - ang3
            ang5 = Math.Sqrt(Ang1 ^ 2 + ang4 ^ 2)

            'the relationship between the gear position and the dimension variable
            BevelGearModel(0).dim_name = "a1"
            ' Each entry pairs a name with a millimetre or degree value: a1 cone distance, a2 face
            ' width, a3 fillet depth, a4 mounting-hole radius.
            BevelGearModel(0).dim_value = RootDimZ
            BevelGearModel(1).dim_name = "a2"
            BevelGearModel(1).dim_value = GearWidth
            BevelGearModel(2).dim_name = "a3"
            BevelGearModel(2).dim_value = add2
            BevelGearModel(3).dim_name = "a4"
            BevelGearModel(3).dim_value = v2 / 2.0#
            ' alfa1 to alfa3 receive the selected member's root, pitch and face angles, in
            ' degrees.
            If GearNumber = 0 Then
                BevelGearModel(4).dim_name = "alfa1"
                BevelGearModel(4).dim_value = BevelGearAngle1
                BevelGearModel(5).dim_name = "alfa2"
                BevelGearModel(5).dim_value = add3
                BevelGearModel(6).dim_name = "alfa3"
                BevelGearModel(6).dim_value = theta1
            ElseIf GearNumber = 1 Then
                BevelGearModel(4).dim_name = "alfa1"
                BevelGearModel(4).dim_value = BevelGearAngle3
                BevelGearModel(5).dim_name = "alfa2"
                BevelGearModel(5).dim_value = add6
                BevelGearModel(6).dim_name = "alfa3"
                BevelGearModel(6).dim_value = theta3
            End If
            '2006/12/18 for to get maximum of the radius (7 dim)
            temp = GearWidth * 0.75 + v2 / 2.0#
            ' Ext_rad starts at 0.75 of the width plus the hole radius. If that reaches AO1G −
            ' add2, it drops to 2 mm below that limit, and if the drop lands at or inside the hole
            ' radius it is set 2 mm outside the hole. With width 12 and hole 20 the start is 19;
            ' AO1G 20 and add2 2 give 16; AO1G 13 gives 9 ≤ 10, so 12.
            If temp >= AO1G - add2 Then
                temp = AO1G - (add2 + 2)
                This_Radius_Invalid = True
            End If
            ' Make sure it's bigger than the mounting hole diameter
            If This_Radius_Invalid And temp <= v2 / 2 Then
                temp = (v2 / 2.0#) + 2
                This_Radius_Invalid = False
            End If

            BevelGearModel(7).dim_name = "Ext_rad"
            BevelGearModel(7).dim_value = temp

            Dim RollAngle As Double
            Dim RollRad As Double
            Dim PitchPressAngle As Double
            Dim InvPitch As Double
            Dim ChordHeight As Double
            Dim InvY As Double
            Dim HalfThkAngle As Double
            Dim RollAtan As Double
            Dim RollInv As Double
            Dim HalfToothAngle As Double

            ' Ceiling of width/6 as an Integer; a 12 mm width gives 2 and 13 mm gives 3. The
            ' sampled sections sit this far beyond the big end and inside the small end.
            Dim interval As Integer = Math.Ceiling(GearWidth / 6)      'Spacing of the pitch points (length not angle)

            ' ===== Big end of the tooth =====
            Dim ModuleBigEnd As Double = m * ((add1 + interval) / add1)
            ' Big-end section at cone distance add1 + interval, module scaled in proportion
            ' (2·46.72/44.72 ≈ 2.089). The base uses BevelGear.PressureAngle in radians, and the
            ' root is 2.5 module times cos of the pitch angle below the pitch diameter.
            If GearNumber = 0 Then
                PitchDia1 = PinionNumberOfTeeth * ModuleBigEnd
                BaseDia1 = PitchDia1 * Math.Cos(BevelGear.PressureAngle)
                RootDia1 = PitchDia1 - 2.5 * ModuleBigEnd * Math.Cos(add3 * PI / 180)
                cPitchCircleRadius = PitchDia1 / 2
            ElseIf GearNumber = 1 Then
                PitchDia1 = GearNumberOfTeeth * ModuleBigEnd
                BaseDia1 = PitchDia1 * Math.Cos(BevelGear.PressureAngle)
                RootDia1 = PitchDia1 - 2.5 * ModuleBigEnd * Math.Cos(add6 * PI / 180)
                cPitchCircleRadius = PitchDia1 / 2
            End If
            ' MinFilAdj and MaxFilAdj order the root and base diameters; the larger starts the
            ' involute and the smaller carries the root point. With 20 teeth: pitch 41.79, base
            ' 39.27, root 37.12, so the base circle starts the flank.
            If RootDia1 <= BaseDia1 Then
                MinFilAdj = RootDia1
                MaxFilAdj = BaseDia1
            ElseIf RootDia1 > BaseDia1 Then
                MinFilAdj = BaseDia1
                MaxFilAdj = RootDia1
            End If
            If GearNumber = 0 Then
                FormativeTeeth = BevelGear.NumberOfTeethP / Math.Cos(add3 * PI / 180)
            ElseIf GearNumber = 1 Then
                FormativeTeeth = BevelGear.NumberOfTeethG / Math.Cos(add6 * PI / 180)
            End If
            ' The half-tooth angle is a quarter of the formative angular pitch, 90/zv degrees, so
            ' ChordalThk = zv·m·sin(90/zv); zv 22.36 gives 4.025° and about 3.28 mm.
            HalfToothAngle = 90 / FormativeTeeth
            ChordalThk = FormativeTeeth * ModuleBigEnd * Math.Sin(HalfToothAngle * PI / 180)
            BaseRadius = MaxFilAdj / 2
            ' Pitch-point pressure angle acos(rb/r), written as an arctangent, about 20° here; the
            ' pitch radius must exceed BaseRadius or Sqrt yields NaN.
            PitchPressAngle = Math.Atan(Math.Sqrt(cPitchCircleRadius ^ 2 - BaseRadius ^ 2) / BaseRadius)
            InvPitch = Math.Tan(PitchPressAngle) - PitchPressAngle
            HalfChordalThk = -ChordalThk / 2
            ChordHeight = Math.Sqrt(cPitchCircleRadius ^ 2 - (ChordalThk / 2) ^ 2)
            ' Half tooth thickness as a polar angle on the pitch circle; adding InvPitch gives the
            ' flank's polar angle where it leaves the base circle.
            HalfThkAngle = Math.Atan(ChordalThk / (2 * ChordHeight))
            RollAngle = 0

            Dim HalfPitchAngle As Double
            Dim PointAngle As Double
            Dim RotAngle As Double
            Dim RotX As Double
            Dim PtX As Double
            Dim PtY As Double
            Dim PtIndex As Integer = 2
            Dim CenterX As Double
            Dim CenterY As Double
            Dim Root1X As Double
            Dim Root1Y As Double
            Dim Root2X As Double
            Dim Root2Y As Double
            Dim RootX As Double
            Dim RootY As Double
            Dim Intercept As Double
            Dim QuadB As Double
            Dim QuadC As Double
            Dim Slope As Double
            Dim QuadA As Double
            Dim ConeDist As Double
            Dim ModuleSmallEnd As Double

            ' An exception in this first point loop is swallowed, keeping the points written so
            ' far and PtIndex where it stopped.
            Try
                ArrDim5(0) = 0
                ArrDim5(1) = 0
                Do While RollAngle <= MaxRollAngle
                    ' The roll parameter t is the tangent of the pressure angle at the point, so t
                    ' − atan t is its involute and rb·√(1 + t²) its radius. The polar angle from
                    ' +Y, HalfThkAngle + InvPitch − inv, shrinks as the point moves out, with X
                    ' negative on this flank.
                    RollRad = RollAngle * PI / 180
                    RollAtan = Math.Atan(RollRad)
                    RollInv = RollRad - RollAtan
                    Dim InvX As Double = -BaseRadius * Math.Sqrt(1 + RollRad ^ 2) * Math.Sin(HalfThkAngle + InvPitch - RollInv)
                    InvY = BaseRadius * Math.Sqrt(1 + RollRad ^ 2) * Math.Cos(HalfThkAngle + InvPitch - RollInv)
                    ' Half the angular pitch from cNumberofTeeth, in radians, is added to each
                    ' point's polar angle to turn the flank about the centre.
                    HalfPitchAngle = 360 / cNumberofTeeth * (PI / 180) / 2
                    PointAngle = Math.Atan(InvX / InvY)
                    Dim PointRadius As Double = Math.Sqrt(InvX ^ 2 + InvY ^ 2)
                    RotAngle = HalfPitchAngle + PointAngle
                    RotX = PointRadius * Math.Sin(RotAngle)
                    Dim RotY As Double = PointRadius * Math.Cos(RotAngle)
                    PtX = RotX
                    ' Subtracting the pitch radius moves the origin to the top of the pitch
                    ' circle, and dividing by 1000 stores metres.
                    PtY = RotY - cPitchCircleRadius
                    ArrDim5(PtIndex) = PtX / 1000
                    PtIndex = PtIndex + 1
                    ArrDim5(PtIndex) = PtY / 1000
                    PtIndex = PtIndex + 1
                    RollAngle = RollAngle + 5
                Loop
            Catch exPoints As Exception
            End Try

            Dim PitchDias(1) As Double
            ' Root point where the involute line meets the root circle
            CenterX = 0
            CenterY = -PitchDia1 / 2
            Slope = (ArrDim5(5) * 1000 - ArrDim5(3) * 1000) / (ArrDim5(4) * 1000 - ArrDim5(2) * 1000)
            Intercept = ArrDim5(3) * 1000 - Slope * ArrDim5(2) * 1000
            ' Putting y = Slope·x + Intercept into the circle equation gives QuadA·x² + QuadB·x +
            ' QuadC = 0. A vertical first segment makes Slope non-finite, and a line that misses
            ' the circle gives a negative discriminant and NaN.
            QuadB = 2 * Slope * Intercept - 2 * CenterY * Slope - 2 * CenterX
            QuadC = Intercept ^ 2 - 2 * CenterY * Intercept + CenterY ^ 2 + CenterX ^ 2 - (MinFilAdj / 2) ^ 2
            QuadA = 1 + Slope ^ 2
            Root1X = (-QuadB + Math.Sqrt(QuadB ^ 2 - 4 * QuadA * QuadC)) / (2 * QuadA)
            Root1Y = Intercept + Slope * Root1X
            Root2X = (-QuadB - Math.Sqrt(QuadB ^ 2 - 4 * QuadA * QuadC)) / (2 * QuadA)
            Root2Y = Intercept + Slope * Root2X
            ' Of the two intersections the upper one is kept, the one nearer the tooth.
            If Root1Y >= Root2Y Then
                RootY = Root1Y
                RootX = Root1X
            Else
                RootY = Root2Y
                RootX = Root2X
            End If
            ArrDim5(0) = RootX / 1000
            ' The root Y is replaced by the depth below the pitch line at this section: cone
            ' distance times tan of the pitch angle minus the root angle (add5). Here 46.72·tan
            ' 3.2° ≈ 2.61.
            If GearNumber = 0 Then
                ConeDist = add1 + interval
                RootY = -ConeDist * Math.Tan((add3 - BevelGearAngle1) * (PI / 180))
                ArrDim5(1) = RootY / 1000
            ElseIf GearNumber = 1 Then
                ConeDist = add1 + interval
                RootY = -ConeDist * Math.Tan((add6 - BevelGearAngle3) * (PI / 180))
                ArrDim5(1) = RootY / 1000
            End If
            ' Trimmed to the entries written, 28 after a full sweep.
            Array.Resize(ArrDim5, PtIndex)
            PitchDias(0) = PitchDia1

            ' ===== Small end of the tooth =====
            ModuleSmallEnd = m * ((add1 - (GearWidth + interval)) / add1)
            ' Small-end section at cone distance add1 − width − interval, giving 2·30.72/44.72 ≈
            ' 1.374 in the example; the same circle, thickness and flank steps follow.
            If GearNumber = 0 Then
                PitchDia2 = PinionNumberOfTeeth * ModuleSmallEnd
                BaseDia2 = PitchDia2 * Math.Cos(BevelGear.PressureAngle)
                RootDia2 = PitchDia2 - 2.5 * ModuleSmallEnd * Math.Cos(add3 * PI / 180)
            ElseIf GearNumber = 1 Then
                PitchDia2 = GearNumberOfTeeth * ModuleSmallEnd
                BaseDia2 = PitchDia2 * Math.Cos(BevelGear.PressureAngle)
                RootDia2 = PitchDia2 - 2.5 * ModuleSmallEnd * Math.Cos(add6 * PI / 180)
            End If
            If RootDia2 <= BaseDia2 Then
                MinFilAdj = RootDia2
                MaxFilAdj = BaseDia2
            ElseIf RootDia2 > BaseDia2 Then
                MinFilAdj = BaseDia2
                MaxFilAdj = RootDia2
            End If
            cPitchCircleRadius = PitchDia2 / 2
            If GearNumber = 0 Then
                FormativeTeeth = BevelGear.NumberOfTeethP / Math.Cos(add3 * PI / 180)
            ElseIf GearNumber = 1 Then
                FormativeTeeth = BevelGear.NumberOfTeethG / Math.Cos(add6 * PI / 180)
            End If
            HalfToothAngle = 90 / FormativeTeeth
            ChordalThk = FormativeTeeth * ModuleSmallEnd * Math.Sin(HalfToothAngle * PI / 180)
            BaseRadius = MaxFilAdj / 2
            PitchPressAngle = Math.Atan(Math.Sqrt(cPitchCircleRadius ^ 2 - BaseRadius ^ 2) / BaseRadius)
            InvPitch = Math.Tan(PitchPressAngle) - PitchPressAngle
            HalfChordalThk = -ChordalThk / 2
            ChordHeight = Math.Sqrt(cPitchCircleRadius ^ 2 - (ChordalThk / 2) ^ 2)
            HalfThkAngle = Math.Atan(ChordalThk / (2 * ChordHeight))
            ' Reset before the second sweep; this loop has no inner Try, so an exception here
            ' reaches the outer Catch and returns 1.
            PtIndex = 2
            ArrDim6(0) = 0
            ArrDim6(1) = 0
            RollAngle = 0
            Do While RollAngle <= MaxRollAngle
                RollRad = RollAngle * PI / 180
                RollAtan = Math.Atan(RollRad)
                RollInv = RollRad - RollAtan
                Dim InvX As Double = -BaseRadius * Math.Sqrt(1 + RollRad ^ 2) * Math.Sin(HalfThkAngle + InvPitch - RollInv)
                InvY = BaseRadius * Math.Sqrt(1 + RollRad ^ 2) * Math.Cos(HalfThkAngle + InvPitch - RollInv)
                HalfPitchAngle = 360 / cNumberofTeeth * (PI / 180) / 2
                PointAngle = Math.Atan(InvX / InvY)
                Dim PointRadius As Double = Math.Sqrt(InvX ^ 2 + InvY ^ 2)
                RotAngle = HalfPitchAngle + PointAngle
                RotX = PointRadius * Math.Sin(RotAngle)
                Dim RotY As Double = PointRadius * Math.Cos(RotAngle)
                PtX = RotX
                PtY = RotY - cPitchCircleRadius
                ArrDim6(PtIndex) = PtX / 1000
                PtIndex = PtIndex + 1
                ArrDim6(PtIndex) = PtY / 1000
                PtIndex = PtIndex + 1
                RollAngle = RollAngle + 5
            Loop

            CenterX = 0
            CenterY = -PitchDia2 / 2
            Slope = (ArrDim6(5) * 1000 - ArrDim6(3) * 1000) / (ArrDim6(4) * 1000 - ArrDim6(2) * 1000)
            Intercept = ArrDim6(3) * 1000 - Slope * ArrDim6(2) * 1000
            QuadB = 2 * Slope * Intercept - 2 * CenterY * Slope - 2 * CenterX
            QuadC = Intercept ^ 2 - 2 * CenterY * Intercept + CenterY ^ 2 + CenterX ^ 2 - (MinFilAdj / 2) ^ 2
            QuadA = 1 + Slope ^ 2
            Root1X = (-QuadB + Math.Sqrt(QuadB ^ 2 - 4 * QuadA * QuadC)) / (2 * QuadA)
            Root1Y = Intercept + Slope * Root1X
            Root2X = (-QuadB - Math.Sqrt(QuadB ^ 2 - 4 * QuadA * QuadC)) / (2 * QuadA)
            Root2Y = Intercept + Slope * Root2X
            If Root1Y >= Root2Y Then
                RootY = Root1Y
                RootX = Root1X
            Else
                RootY = Root2Y
                RootX = Root2X
            End If
            ArrDim6(0) = RootX / 1000
            ArrDim6(1) = RootY / 1000
            ' The depth uses Ang1 − interval as cone distance, 32.72 − 2 = 30.72 in the example,
            ' giving 30.72·tan 3.2° ≈ 1.72.
            If GearNumber = 0 Then
                ConeDist = Ang1 - interval
                RootY = -ConeDist * Math.Tan((add3 - BevelGearAngle1) * (PI / 180))
                ArrDim6(1) = RootY / 1000
            ElseIf GearNumber = 1 Then
                ConeDist = Ang1 - interval
                RootY = -ConeDist * Math.Tan((add6 - BevelGearAngle3) * (PI / 180))
                ArrDim6(1) = RootY / 1000
            End If
            Array.Resize(ArrDim6, PtIndex)
            ' Both section pitch diameters, big end first.
            PitchDias(1) = PitchDia2

            ' The model call gets both flanks, the tooth count, the dimension table, both cone
            ' distances, the section diameters and the spacing, and fills MySystemNames; a return
            ' of 1 is passed straight back as failure.
            rtrnval = MyStBevelGear.RSE_BevelGear_Straight(ArrDim5, ArrDim6, MySystemNames, cNumberofTeeth, BevelGearModel, Ang, Ang1, PitchDias, interval)
            If rtrnval = 1 Then
                prepGetInvoluteCurve_StraightBevelGear = 1
                Exit Function
            End If

            ' Returned feature names go to the P fields for the pinion and to the G fields for any
            ' other GearNumber.
            If GearNumber = 0 Then
                modIOVariables.EditToothFeatureNameP = MySystemNames.ToothFeatureName
                modIOVariables.EditToothPatternNameP = MySystemNames.ToothPatternName
                modIOVariables.EditSimplyProtFeatureNameP = MySystemNames.SimplyProtFeatureName
                modIOVariables.EditSimplyCutFeatureNameP = MySystemNames.SimplyCutFeatureName
            Else
                modIOVariables.EditToothFeatureNameG = MySystemNames.ToothFeatureName
                modIOVariables.EditToothPatternNameG = MySystemNames.ToothPatternName
                modIOVariables.EditSimplyProtFeatureNameG = MySystemNames.SimplyProtFeatureName
                modIOVariables.EditSimplyCutFeatureNameG = MySystemNames.SimplyCutFeatureName
            End If

            prepGetInvoluteCurve_StraightBevelGear = 0
        Catch ex As Exception
            prepGetInvoluteCurve_StraightBevelGear = 1
        End Try
    End Function
End Class
End Namespace
