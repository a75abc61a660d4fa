' Computes the total pitch length of a belt wrapped around three pulleys whose centers form a
' triangle, given the three center distances and the three pitch diameters. The corner angles of
' the triangle come from the law of cosines. The tilt of the belt on each straight span comes from
' the difference in diameters divided by twice that span's center distance. A branch on which
' pulley of each pair is larger combines these values into each pulley's arc of contact, stored in
' out_ArcOfContact_P1 to P3. The result is the sum of the three wrapped arcs and the three
' straight spans, in the inputs' length unit.
Imports System.Math
Partial Module VBelts_Cal
    'Three Pullies Config


    Public Function getCBL_3( _
                        ByVal CD_12 As Double, ByVal CD_23 As Double, ByVal CD_13 As Double, _
                        ByVal PitchDia_P1 As Double, ByVal PitchDia_P2 As Double, ByVal PitchDia_P3 As Double) As Double

        ' Holds the tilt in degrees of the span between pulleys 2 and 3. CBL_Angle_D23 holds the
        ' tilt of the span between pulleys 1 and 2, and t1 holds the tilt between pulleys 1 and 3.
        Dim CBL_Angle_D12 As Double
        Dim CBL_Angle_D23 As Double
        Dim t1 As Double
        Dim t2 As Double
        Dim temp As Double
        Dim D1oc As Double
        Dim D2oc As Double
        Dim D3oc As Double
        ' Corner angles in degrees: angleOD12 is the corner at pulley 1 and angleOD13 the corner
        ' at pulley 2. All three variables are reused near the end to hold straight span lengths.
        Dim angleOD12 As Double
        Dim angleOD23 As Double
        Dim angleOD13 As Double
        Dim D1D2 As Double
        Dim D2D3 As Double
        Dim D1D3 As Double

        'D1D2=Diameter of pulley One - Diameter of pulley two  (0-180)
        'D2D3=Diameter of pulley Two - Diameter of pulley three

        temp = Val((CD_12 ^ 2 + CD_13 ^ 2 - CD_23 ^ 2) / (2 * CD_12 * CD_13))
        ' temp is the cosine of the corner at pulley 1, and Atan(-x/Sqrt(1-x²)) + π/2 equals
        ' arccos(x). At 1 or more the centers are collinear, so the angle is taken as 0, which
        ' also keeps the square root away from zero or a negative number.
        If temp < 1 Then
            angleOD12 = Atan(-temp / Sqrt(-temp * temp + 1)) + 2 * Atan(1)
            angleOD12 = angleOD12 * 180 / PI
        Else
            angleOD12 = 0
        End If
        ' Same arccos, for the corner at pulley 2, opposite side CD_13.
        temp = Val((CD_12 ^ 2 + CD_23 ^ 2 - CD_13 ^ 2) / (2 * CD_12 * CD_23))
        If temp < 1 Then
            angleOD13 = Atan(-temp / Sqrt(-temp * temp + 1)) + 2 * Atan(1)
            angleOD13 = angleOD13 * 180 / PI
        Else
            angleOD13 = 0
        End If
        ' Cosine of the corner at pulley 3, opposite side CD_12.
        temp = Val((CD_23 ^ 2 + CD_13 ^ 2 - CD_12 ^ 2) / (2 * CD_23 * CD_13))
        If temp < 1 Then
            angleOD23 = Atan(-temp / Sqrt(-temp * temp + 1)) + 2 * Atan(1)
            angleOD23 = (angleOD12 + angleOD23 + angleOD13) - 180
            angleOD23 = angleOD23 * PI / 180
        Else
            angleOD23 = 0
        End If
        ' Atan(x/Sqrt(1-x²)) is arcsin(x), so each tilt is the arcsine of the diameter difference
        ' over twice the center distance. Which pulley of a pair is larger decides whether that
        ' tilt adds to or subtracts from each arc of contact.
        If PitchDia_P2 >= PitchDia_P3 Then
            D2D3 = Val((PitchDia_P2 - PitchDia_P3) / (2 * CD_23))
            CBL_Angle_D12 = Atan(D2D3 / Sqrt(-D2D3 * D2D3 + 1)) * 180 / PI
            If PitchDia_P1 >= PitchDia_P2 Then
                D1D2 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                CBL_Angle_D23 = Atan(D1D2 / Sqrt(-D1D2 * D1D2 + 1)) * 180 / PI
                If PitchDia_P3 >= PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    ' With equal diameters on an equilateral triangle, every tilt is 0. P1 gets
                    ' 180-60, P2 gets 180-60 and P3 gets 60+60, so each arc is 120 degrees and the
                    ' three sum to 360.
                    out_ArcOfContact_P1 = Val(180 - CBL_Angle_D23 - angleOD12 - t1)
                    out_ArcOfContact_P2 = Val(180 + CBL_Angle_D23 - angleOD13 + CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 + t1 - CBL_Angle_D12)
                Else
                    If (PitchDia_P3 < PitchDia_P1) Then
                        D1D3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                        t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                        out_ArcOfContact_P1 = Val(180 + CBL_Angle_D23 - angleOD12 + t1)
                        out_ArcOfContact_P2 = Val(180 - CBL_Angle_D23 - angleOD13 + CBL_Angle_D12)
                        out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 - t1 - CBL_Angle_D12)
                    End If
                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                D1D2 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                CBL_Angle_D23 = Atan(D1D2 / Sqrt(-D1D2 * D1D2 + 1)) * 180 / PI
                If PitchDia_P3 >= PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    out_ArcOfContact_P1 = Val(180 - CBL_Angle_D23 - angleOD12 - t1)
                    out_ArcOfContact_P2 = Val(180 + CBL_Angle_D23 - angleOD13 + CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 + t1 - CBL_Angle_D12)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    out_ArcOfContact_P1 = Val(180 - CBL_Angle_D23 - angleOD12 + t1)
                    out_ArcOfContact_P2 = Val(180 + CBL_Angle_D23 - angleOD13 + CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 - t1 - CBL_Angle_D12)
                End If
            End If
        ElseIf PitchDia_P2 < PitchDia_P3 Then
            ' With pulley 3 larger than pulley 2, the 2–3 tilt changes sign in the P2 and P3 arcs
            ' compared with the branch above.
            D2D3 = Val((PitchDia_P3 - PitchDia_P2) / (2 * CD_23))
            CBL_Angle_D12 = Atan(D2D3 / Sqrt(-D2D3 * D2D3 + 1)) * 180 / PI
            If PitchDia_P1 >= PitchDia_P2 Then
                D1D2 = Val((PitchDia_P1 - PitchDia_P2) / (2 * CD_12))
                CBL_Angle_D23 = Atan(D1D2 / Sqrt(-D1D2 * D1D2 + 1)) * 180 / PI
                If PitchDia_P3 >= PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    out_ArcOfContact_P1 = Val(180 + CBL_Angle_D23 - angleOD12 - t1)
                    out_ArcOfContact_P2 = Val(180 - CBL_Angle_D23 - angleOD13 - CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 + t1 + CBL_Angle_D12)
                ElseIf PitchDia_P3 < PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P1 - PitchDia_P3) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    out_ArcOfContact_P1 = Val(180 + CBL_Angle_D23 - angleOD12 + t1)
                    out_ArcOfContact_P2 = Val(180 - CBL_Angle_D23 - angleOD13 - CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 - t1 + CBL_Angle_D12)
                End If
            ElseIf PitchDia_P2 > PitchDia_P1 Then
                D1D2 = Val((PitchDia_P2 - PitchDia_P1) / (2 * CD_12))
                CBL_Angle_D23 = Atan(D1D2 / Sqrt(-D1D2 * D1D2 + 1)) * 180 / PI
                If PitchDia_P3 >= PitchDia_P1 Then
                    D1D3 = Val((PitchDia_P3 - PitchDia_P1) / (2 * CD_13))
                    t1 = Atan(D1D3 / Sqrt(-D1D3 * D1D3 + 1)) * 180 / PI
                    out_ArcOfContact_P1 = Val(180 - CBL_Angle_D23 - angleOD12 - t1)
                    out_ArcOfContact_P2 = Val(180 + CBL_Angle_D23 - angleOD13 - CBL_Angle_D12)
                    out_ArcOfContact_P3 = Val(angleOD12 + angleOD13 + t1 + CBL_Angle_D12)
                Else
                End If
            End If
        End If
        ' Each wrapped length is the radius times the arc in radians. For example, a diameter of
        ' 100 with a 120 degree arc gives 50 × 2.094 ≈ 104.7.
        D1oc = Val((PitchDia_P1 / 2) * (out_ArcOfContact_P1 * PI / 180))
        D2oc = Val((PitchDia_P2 / 2) * (out_ArcOfContact_P2 * PI / 180))
        D3oc = Val((PitchDia_P3 / 2) * (out_ArcOfContact_P3 * PI / 180))

        ' Each span is its center distance times the cosine of the tilt for the same pair of
        ' pulleys. For example, diameters 200 and 100 set 500 apart give a sine of 0.1, a tilt of
        ' about 5.74 degrees and a span of about 497.5.
        angleOD12 = Val(CD_12 * Cos(CBL_Angle_D23 * PI / 180))
        angleOD13 = Val(CD_23 * Cos(CBL_Angle_D12 * PI / 180))
        angleOD23 = Val(CD_13 * Cos(t1 * PI / 180))

        ' In the equilateral example with 500 sides and 100 diameters, the total is 3 × 104.7 + 3
        ' × 500 ≈ 1814.2.
        getCBL_3 = Val(D1oc + D2oc + D3oc + angleOD12 + angleOD13 + angleOD23)
    End Function
End Module
