' Builds the involute flank of a spur gear tooth as six x,y points, either for an external gear
' (base circle to tip circle) or an internal gear (base circle to root circle). Each routine
' clears and refills the module-level Arr_AlphaInvolute array, so a later call overwrites the
' previous curve. It derives the base tooth thickness and the pressure angle at the far circle,
' then steps that angle in five equal increments, giving tooth half-thickness and height at each
' radius. SelectSet groups the dimensions of one gear pair.
Option Strict Off
Option Explicit On

Imports SEERCommon

Partial Module SpurGearAdv_Cal


#Region " Structures "
    ''' <summary>
    ''' Holds one gear pair's tooth counts, center distances, profile shifts, and each gear's
    ''' diameters and chordal tooth measurements, plus flag, difference and index fields for
    ''' comparing pairs.
    ''' </summary>
    Private Structure SelectSet
        Dim SS_Z1 As Double
        Dim SS_Z2 As Double
        Dim SS_CR As Double 'center distance (reference)
        Dim SS_CD As Double 'center distance (running)
        Dim SS_GR As Double 'gear ratio
        Dim SS_TCor As Double 'tolerance correction
        Dim SS_x1 As Double 'profile shift factor 1
        Dim SS_x2 As Double 'profile shift factor 2
        Dim SS_Wpcd1 As Double
        Dim SS_Wpcd2 As Double
        Dim SS_RootDia1 As Double
        Dim SS_RootDia2 As Double
        Dim SS_BaseDia1 As Double
        Dim SS_BaseDia2 As Double
        Dim SS_PitchDia1 As Double
        Dim SS_PitchDia2 As Double
        Dim SS_OuterDia1 As Double
        Dim SS_OuterDia2 As Double
        Dim SS_ToothThk1 As Double
        Dim SS_ToothThk2 As Double
        Dim SS_ChordLen1 As Double
        Dim SS_ChordLen2 As Double
        Dim SS_ChordH1 As Double
        Dim SS_ChordH2 As Double
        Dim SS_ChordDim1 As Double
        Dim SS_ChordDim2 As Double
        Dim SS_AlphaW As Double
        Dim SS_AlphaWT As Double
        Dim SS_PrdCD As Double
        Dim SS_flag As Boolean
        Dim SS_diff As Double
        Dim SS_Index As Short
        Dim SS_flag_sum As Short
    End Structure
#End Region

#Region " Variables "
#End Region


    Private Sub prepGetInvoluteCurve_ExternalGear(ByVal cPressureAngle As Double, ByVal cNumberofTeeth As Double, ByVal cOutsideDiameter As Double, ByVal cBaseDiameter As Double, ByVal cPitchDiameter As Double, ByVal cRootDiameter As Double, ByVal index As Short)
        Dim Rb, Ro, a, aa, a1, tan_a As Double
        Dim D, X, h, c, r As Double
        Dim hY As Double
        Dim K As Double
        Dim pcd As Double
        Dim AlphaInvolute(5000) As Double 'values for 5 degrees
        Dim alpha5versusAlpha10Fact As Double
        Dim index_Arr_Alpha As Short
        Dim index_Alpha As Short
        Dim index_AlphaInv As Short
        Dim XRack As Double
        Dim I As Double
        Dim TanTheta_j As Double

        Ro = cOutsideDiameter / 2
        Rb = cBaseDiameter / 2
        pcd = cPitchDiameter / 2 'pcd is a part of the Standard DIN 3960, 5.3.1
        ' The loop runs from 0 to this value inclusive, so it yields six points.
        alpha5versusAlpha10Fact = 5
        For index_Alpha = 0 To 5000
            Arr_AlphaInvolute(index_Alpha) = 0
            AlphaInvolute(index_Alpha) = 0
        Next index_Alpha

        Dim WNTheta, InvAlphaK As Double
        ' WNTheta is the circular pitch, so WNTheta/2/(2*pcd) below reduces to pi/(2z).
        WNTheta = PI * (2 * pcd) / cNumberofTeeth
        InvAlphaK = Math.Tan(cPressureAngle) - cPressureAngle
        ' r is the base tooth thickness: base diameter times (pi/(2z) + inv alpha).
        r = 2 * Rb * (WNTheta / 2 / (2 * pcd) + InvAlphaK)
        TanTheta_j = r / 2 / Rb
        ' Atan(-X/Sqrt(1-X^2)) + 2*Atan(1) is arccos(X), so 90 minus it is arcsin of r/(2*Rb) in
        ' degrees.
        a = 90 - (Math.Atan(-(TanTheta_j) / Math.Sqrt(-(TanTheta_j) * (TanTheta_j) + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        X = Rb / Ro
        ' aa is the pressure angle at the tip circle. For example, Ro = Rb/cos 30 gives aa = 30
        ' and ThetaIncr = 6, so the loop samples 0, 6, 12, 18, 24 and 30 degrees and ends on the
        ' tip circle.
        aa = (Math.Atan(-(X) / Math.Sqrt(-(X) * (X) + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        Dim ThetaIncr As Double 'this is the incremental value of theta
        ThetaIncr = aa / alpha5versusAlpha10Fact
        tan_a = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
        tan_a = tan_a * (180 / PI)
        ' Once Ro is recomputed it is never below Rb, so the branch in the loop reassigns tan_a
        ' from aa and the added a1 does not carry over.
        a1 = tan_a / alpha5versusAlpha10Fact
        tan_a = 0
        aa = 0
        index_AlphaInv = 0
        index_Alpha = 0
        index_Arr_Alpha = 0

        '''''Teeth Thk
        Dim CORD_THK As Double
        ' Sagitta Rb(1 - cos a) of the base-circle arc at angle a; subtracting it from Rb sets the
        ' height of the base-circle point.
        CORD_THK = Rb - Rb * Math.Cos(a * (PI / 180))
        X = r / 2 / Rb
        ' Reference angle subtracted from each triangle angle h.
        I = (Math.Atan(-(X) / Math.Sqrt(-(X) * (X) + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        Do While index_AlphaInv <= alpha5versusAlpha10Fact
            ' Ro is reassigned below on every pass, so this test sees the previous pass's radius.
            ' On the second pass Ro equals Rb, and tan_a still takes the involute of aa.
            If (Ro >= Rb) Then
                tan_a = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
                tan_a = tan_a * (180 / PI)
            End If
            ' aa + inv(aa) in radians equals tan(aa), so XRack is the roll length and Ro becomes
            ' Rb/cos(aa), the radius where the involute's pressure angle is aa.
            XRack = Rb * ((aa + tan_a) * (PI / 180))
            Ro = (Rb ^ 2 + XRack ^ 2) ^ 0.5
            c = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
            If (Ro > Rb) Then
                ' Law-of-cosines distance between the involute's start on the base circle and its
                ' point at radius Ro, which are inv(aa) apart. On the first pass aa is 0, so Ro
                ' equals Rb, D is 0, h is not updated and hY is 0.
                D = (Rb ^ 2 + Ro ^ 2 - 2 * Rb * Ro * Math.Cos(tan_a * (PI / 180))) ^ 0.5
            Else
                D = 0
            End If
            If (D <> 0) Then
                ' At X exactly 1 the division gives negative infinity and the arccos form returns
                ' 0.
                X = (Rb ^ 2 + D ^ 2 - Ro ^ 2) / (2 * Rb * D)
                h = (Math.Atan(-X / Math.Sqrt(-X * X + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                h = h - I
            End If
            ' Tooth thickness at radius Ro: 2Ro(pi/(2z) + inv alpha - inv aa). On the first pass
            ' it equals r.
            K = (2 * Ro * (WNTheta / 2 / (2 * pcd) + InvAlphaK - c))
            hY = D * Math.Sin((180 - h) * (PI / 180))
            ' x is minus half the thickness and y the height, both divided by 1000; here y is also
            ' lowered by 0.1 first.
            Arr_AlphaInvolute(index_Alpha) = -(K / 2 / 1000)
            Arr_AlphaInvolute(index_Alpha + 1) = ((Rb - CORD_THK + hY) - 0.1) / 1000
            AlphaInvolute(index_Arr_Alpha) = Arr_AlphaInvolute(index_Alpha)
            AlphaInvolute(index_Arr_Alpha + 1) = Arr_AlphaInvolute(index_Alpha + 1)
            tan_a = tan_a + a1
            aa = aa + ThetaIncr
            index_AlphaInv = index_AlphaInv + 1
            index_Alpha = index_Alpha + 2
            index_Arr_Alpha = index_Arr_Alpha + 2
        Loop
    End Sub
    ''' <summary>
    ''' Same construction as the external routine, but it starts from the root radius, so the points
    ''' run from the base circle out to the root circle.
    ''' </summary>
    Private Sub prepGetInvoluteCurve_InternalGear(ByVal cPressureAngle As Double, ByVal cNumberofTeeth As Double, ByVal cOutsideDiameter As Double, ByVal cBaseDiameter As Double, ByVal cPitchDiameter As Double, ByVal cRootDiameter As Double, ByVal index As Short)
        Dim Rb, Ro, a, aa, a1, tan_a As Double
        Dim D, X, h, c, r As Double
        Dim hY As Double
        Dim K As Double
        Dim pcd As Double
        Dim AlphaInvolute(5000) As Double 'values for 5 degrees
        Dim alpha5versusAlpha10Fact As Double
        Dim index_Arr_Alpha As Short
        Dim index_Alpha As Short
        Dim index_AlphaInv As Short
        Dim XRack As Double
        Dim I As Double
        Dim TanTheta_j As Double

        ' The root circle must lie outside the base circle, or Rb/Ro exceeds 1 and acos below is
        ' undefined.
        Ro = cRootDiameter / 2
        Rb = cBaseDiameter / 2
        pcd = cPitchDiameter / 2 '  'pcd is a part of the Standard DIN 3960, 5.3.1

        'no of points for a 5 degree profile
        alpha5versusAlpha10Fact = 5

        index_Alpha = 0

        For index_Alpha = 0 To 5000
            Arr_AlphaInvolute(index_Alpha) = 0
            AlphaInvolute(index_Alpha) = 0
        Next index_Alpha

        Dim WNTheta, InvAlphaK As Double
        WNTheta = PI * (2 * pcd) / cNumberofTeeth
        InvAlphaK = Math.Tan(cPressureAngle) - cPressureAngle
        ' Same base tooth thickness as the external routine, since cBaseDiameter/2 equals Rb.
        r = 2 * (cBaseDiameter / 2) * (WNTheta / 2 / (2 * pcd) + InvAlphaK)
        TanTheta_j = r / 2 / Rb
        a = 90 - (Math.Atan(-(TanTheta_j) / Math.Sqrt(-(TanTheta_j) * (TanTheta_j) + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        X = Rb / Ro
        aa = (Math.Atan(-(X) / Math.Sqrt(-(X) * (X) + 1)) + 2 * Math.Atan(1)) * (180 / PI)

        Dim ThetaIncr As Double 'this is the incremental value of theta
        ThetaIncr = aa / alpha5versusAlpha10Fact
        tan_a = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
        tan_a = tan_a * (180 / PI)
        a1 = tan_a / alpha5versusAlpha10Fact
        tan_a = 0
        aa = 0
        index_AlphaInv = 0
        index_Alpha = 0
        index_Arr_Alpha = 0

        '''''Teeth Thk
        Dim CORD_THK As Double
        CORD_THK = Rb - Rb * Math.Cos(a * (PI / 180))
        X = r / 2 / Rb
        I = (Math.Atan(-(X) / Math.Sqrt(-(X) * (X) + 1)) + 2 * Math.Atan(1)) * (180 / PI)
        ' The last of the six passes lands on Ro equal to the root radius.
        Do While index_AlphaInv <= alpha5versusAlpha10Fact
            If (Ro >= Rb) Then
                tan_a = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
                tan_a = tan_a * (180 / PI)
            End If
            XRack = Rb * ((aa + tan_a) * (PI / 180))
            Ro = (Rb ^ 2 + XRack ^ 2) ^ 0.5
            c = Math.Tan(aa * (PI / 180)) - aa * (PI / 180)
            If (Ro > Rb) Then
                D = (Rb ^ 2 + Ro ^ 2 - 2 * Rb * Ro * Math.Cos(tan_a * (PI / 180))) ^ 0.5
            Else
                D = 0
            End If
            If (D <> 0) Then
                X = (Rb ^ 2 + D ^ 2 - Ro ^ 2) / (2 * Rb * D)
                h = (Math.Atan(-X / Math.Sqrt(-X * X + 1)) + 2 * Math.Atan(1)) * (180 / PI)
                h = h - I
            End If
            K = (2 * Ro * (WNTheta / 2 / (2 * pcd) + InvAlphaK - c))
            hY = D * Math.Sin((180 - h) * (PI / 180))
            Arr_AlphaInvolute(index_Alpha) = -(K / 2 / 1000)
            ' Unlike the external routine, y gets no 0.1 offset.
            Arr_AlphaInvolute(index_Alpha + 1) = ((Rb - CORD_THK + hY)) / 1000
            AlphaInvolute(index_Arr_Alpha) = Arr_AlphaInvolute(index_Alpha)
            AlphaInvolute(index_Arr_Alpha + 1) = Arr_AlphaInvolute(index_Alpha + 1)
            tan_a = tan_a + a1
            aa = aa + ThetaIncr
            index_AlphaInv = index_AlphaInv + 1
            index_Alpha = index_Alpha + 2
            index_Arr_Alpha = index_Arr_Alpha + 2
        Loop
    End Sub

End Module
