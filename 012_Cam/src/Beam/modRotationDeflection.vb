' Computes slope and deflection along a beam by numerically integrating bending moment, and keeps
' the results in two module-level arrays that the graphing code reads. RotationDeflectionValues is
' the entry point. It sizes and clears both arrays, picks a reference support whose rotation is
' known, and then runs GetRotationValue and GetDeflectionValue outward from that row, in that
' order. When there are two supports and neither is fixed, GetRotationForSimplySupportedBeam first
' writes the closed-form rotation at the first support, and the integration starts from that
' value. Each row index is a position times 1000. Columns 1 and 2 hold the XY and XZ planes,
' column 3 holds their resultant, and column 0 is never written.
Namespace Beam
Module modRotationDeflection
    ''' <summary>
    ''' Filled by RotationDeflectionValues and read one column at a time by modRotationGraph. The
    ''' size declared here is replaced by ReDim before any use.
    ''' </summary>
    Public RotationGraphValues(1, 3) As Double
    ''' <summary>
    ''' Same layout as RotationGraphValues. The deflections are integrated from the rotation rows,
    ''' so they are valid only after the rotation pass for the same beam has run.
    ''' </summary>
    Public DeflectionGraphValues(1, 3) As Double
    ''' <summary>
    ''' Every input (section length, supports, loads, modulus, moments of inertia) is read through
    ''' this instance's Beams property.
    ''' </summary>
    Dim frm As New frmBeams
    'This procedure calculates the slope values on different positions along the length of beam and stores in array.
    'This procedure calls the procedure GetRotationForSimplySupportedBeam()
    Public Sub RotationDeflectionValues()
        Dim SupportCount As Short
        Dim SectionLength As Double
        Dim FirstSupportDistance As Double
        Dim SecondSupportDistance As Double
        ' Any exception ends the calculation and is passed to the caller, leaving the arrays as
        ' far as they were filled.
        Try
            ' Rows run from 0 to the section length times 1000. ReDim also resets every entry to
            ' zero, and both integrations rely on that zero as the starting deflection at the
            ' reference row.
            SectionLength = frm.Beams.Section1.SectionLength * 1000
            ReDim RotationGraphValues(SectionLength, 3)

            ReDim DeflectionGraphValues(SectionLength, 3)

            SupportCount = frm.Beams.SupportCount
            SectionLength = frm.Beams.Section1.SectionLength

            ' Items(1) and Items(2) are taken as the first and second support. The first distance
            ' is rounded so that it addresses one row exactly.
            FirstSupportDistance = frm.Beams.Items(1).SupportDistance * 1000
            FirstSupportDistance = System.Math.Round(FirstSupportDistance)
            ' The second support is read only when two exist; otherwise SecondSupportDistance
            ' stays 0.
            If SupportCount = 2 Then
                SecondSupportDistance = frm.Beams.Items(2).SupportDistance * 1000
            End If
            ' The reference is the support where the slope is known: zero at a fixed or single
            ' support, or computed at the first support when neither of two supports is fixed. Any
            ' other SupportCount skips both integrations and leaves only the zeroed deflection
            ' rows set below.
            Select Case SupportCount
                Case 1
                    ' A single support is treated as fixed, so the rotation is zero there and
                    ' integration runs both ways from it.
                    RotationGraphValues(FirstSupportDistance, 1) = 0
                    RotationGraphValues(FirstSupportDistance, 2) = 0
                    RotationGraphValues(FirstSupportDistance, 3) = 0
                    GetRotationValue(FirstSupportDistance)
                    GetDeflectionValue(FirstSupportDistance)

                Case 2
                    ' With exactly one fixed support, integration starts from that one, because it
                    ' is the only place where the slope is known to be zero.
                    If IsSupportFixed(1) Xor IsSupportFixed(2) Then
                        If IsSupportFixed(1) Then
                            RotationGraphValues(FirstSupportDistance, 1) = 0
                            RotationGraphValues(FirstSupportDistance, 2) = 0
                            RotationGraphValues(FirstSupportDistance, 3) = 0
                            GetRotationValue(FirstSupportDistance)
                            GetDeflectionValue(FirstSupportDistance)
                        Else
                            RotationGraphValues(SecondSupportDistance, 1) = 0
                            RotationGraphValues(SecondSupportDistance, 2) = 0
                            RotationGraphValues(SecondSupportDistance, 3) = 0
                            GetRotationValue(SecondSupportDistance)
                            GetDeflectionValue(SecondSupportDistance)
                        End If
                    ElseIf IsSupportFixed(1) And IsSupportFixed(2) Then
                        RotationGraphValues(FirstSupportDistance, 1) = 0
                        RotationGraphValues(FirstSupportDistance, 2) = 0
                        RotationGraphValues(FirstSupportDistance, 3) = 0
                        GetRotationValue(FirstSupportDistance)
                        GetDeflectionValue(FirstSupportDistance)
                    Else 
                        ' Must run before GetRotationValue, because it writes the rotation at the
                        ' first-support row and both integration directions grow from that seed
                        ' value.
                        GetRotationForSimplySupportedBeam()
                        GetRotationValue(FirstSupportDistance)
                        GetDeflectionValue(FirstSupportDistance)
                    End If
            End Select
            ' Deflection at each support is forced to zero after the integration. Only these rows
            ' are overwritten, not the values already integrated beyond them.
            DeflectionGraphValues(FirstSupportDistance, 1) = 0
            DeflectionGraphValues(FirstSupportDistance, 2) = 0
            DeflectionGraphValues(FirstSupportDistance, 3) = 0
            If SupportCount = 2 Then
                DeflectionGraphValues(SecondSupportDistance, 1) = 0
                DeflectionGraphValues(SecondSupportDistance, 2) = 0
                DeflectionGraphValues(SecondSupportDistance, 3) = 0
            End If

        Catch ex As Exception
            Throw
        End Try
    End Sub

    'This procedure calculates the slope values on different positions between the support and consider this value as slope value at maximum bending moment position..
    'This procedure called from the procedure RotationDeflectionValues()
    Private Sub GetRotationValue(ByVal ReferenceSupportDistance As Double)
        Dim Count As Double
        Dim SectionLength As Double
        Dim TempMoment(1, 2) As Double
        Try
            ' TempMoment has one row per index, like the result arrays. Column 1 holds the
            ' XY-plane moment and column 2 the XZ-plane moment, each taken from the moment
            ' routines at every row.
            SectionLength = frm.Beams.Section1.SectionLength * 1000
            ReDim TempMoment(SectionLength, 3)
            'Values of Bending moment in the plane of bending are stored in array TempMoment
            For Count = 0 To SectionLength
                TempMoment(Count, 1) = GetMomentValuesForXYPlane(Count, 2)
                TempMoment(Count, 2) = GetMomentValuesForXZPlane(Count, 2)
            Next Count

            'Values of slope in the plane of bending are stored in array from support position to maximum bending moment position.
            'Here slope value at maximum bending moment position is considered as slope value at maximum bending moment
            'which is zero theoritically 
            For Count = ReferenceSupportDistance - 1 To 0 Step -1

                ' Backward trapezoid step: rotation(i) = rotation(i+1) -
                ' (M(i)+M(i+1))*1000/(2*E*Ixx). For example, M(4)=3, M(5)=5 and E*Ixx=2000 give
                ' rotation(4) = rotation(5) - 2.
                RotationGraphValues(Count, 1) = ((-TempMoment(Count, 1)) + (-TempMoment(Count + 1, 1))) * 1000 / _
                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                RotationGraphValues(Count + 1, 1)

                ' The same step in the XZ plane, using MomentOfInertia_YY.
                RotationGraphValues(Count, 2) = ((-TempMoment(Count, 2)) + (-TempMoment(Count + 1, 2))) * 1000 / _
                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                RotationGraphValues(Count + 1, 2)

                ' Column 3 is the resultant magnitude of the two plane slopes, so it is never
                ' negative.
                RotationGraphValues(Count, 3) = ((RotationGraphValues(Count, 1)) ^ 2 + _
                (RotationGraphValues(Count, 2)) ^ 2) ^ 0.5

            Next Count

            'condition for general model beam supported on fixed fixed ends at different distance
            If frm.Beams.SupportCount = 2 Then
                'Values of slope in the plane of bending are stored in array from support position to maximum bending moment position.
                'Here slope value at maximum bending moment position is considered as slope value at maximum bending moment
                'which is zero theoritically
                If IsSupportFixed(2) Then
                    Dim StartMaxMomentDistance As Double
                    ' Row of the second support, rounded in the same way as the first.
                    StartMaxMomentDistance = System.Math.Round(frm.Beams.Items(2).SupportDistance * 1000)
                    ' Runs from just past the reference row to one row before the second support.
                    ' When the reference is the second support itself, this range is empty.
                    For Count = ReferenceSupportDistance + 1 To StartMaxMomentDistance - 1
                        ' The first step after a start row uses twice the moment at the current
                        ' row instead of averaging with the start row, so the increment is
                        ' M(i)*1000/(E*I). For example, M=2 and E*I=1000 add 2 to the start value.
                        If Count = ReferenceSupportDistance + 1 Then
                            RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                            (TempMoment(Count, 1))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                            RotationGraphValues(Count - 1, 1)

                            RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                            (TempMoment(Count, 2))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                            RotationGraphValues(Count - 1, 2)
                        Else
                            ' Forward trapezoid step: rotation(i) = rotation(i-1) +
                            ' (M(i)+M(i-1))*1000/(2*E*I). The sign is the reverse of the backward
                            ' pass.
                            RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                            (TempMoment(Count - 1, 1))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                            RotationGraphValues(Count - 1, 1)

                            RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                            (TempMoment(Count - 1, 2))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                            RotationGraphValues(Count - 1, 2)
                        End If


                        RotationGraphValues(Count, 3) = ((RotationGraphValues(Count, 1)) ^ 2 + _
                        (RotationGraphValues(Count, 2)) ^ 2) ^ 0.5
                    Next Count
                    ' Nothing lies beyond a second support placed at the beam end, so the second
                    ' segment is skipped in that case.
                    If StartMaxMomentDistance <> SectionLength Then
                        ' The row at the second support is never written here. It keeps the zero
                        ' from ReDim, or the zero set for the reference, so integration beyond it
                        ' starts from zero slope.
                        For Count = StartMaxMomentDistance + 1 To SectionLength
                            ' The same first-step rule as above, restarted at the row just after
                            ' the second support.
                            If Count = StartMaxMomentDistance + 1 Then
                                RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                                (TempMoment(Count, 1))) * 1000 / _
                                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                                RotationGraphValues(Count - 1, 1)

                                RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                                (TempMoment(Count, 2))) * 1000 / _
                                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                                RotationGraphValues(Count - 1, 2)

                            Else
                                RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                                (TempMoment(Count - 1, 1))) * 1000 / _
                                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                                RotationGraphValues(Count - 1, 1)

                                RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                                (TempMoment(Count - 1, 2))) * 1000 / _
                                (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                                RotationGraphValues(Count - 1, 2)
                            End If
                            RotationGraphValues(Count, 3) = ((RotationGraphValues(Count, 1)) ^ 2 + _
                                    (RotationGraphValues(Count, 2)) ^ 2) ^ 0.5
                        Next Count
                    End If
                Else
                    ' When the second support is not fixed, integration runs forward without a
                    ' break to the beam end, straight across the second support.
                    For Count = ReferenceSupportDistance + 1 To SectionLength
                        If Count = ReferenceSupportDistance + 1 Then
                            RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                            (TempMoment(Count, 1))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                            RotationGraphValues(Count - 1, 1)

                            RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                            (TempMoment(Count, 2))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                            RotationGraphValues(Count - 1, 2)

                        Else
                            RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                            (TempMoment(Count - 1, 1))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                            RotationGraphValues(Count - 1, 1)

                            RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                            (TempMoment(Count - 1, 2))) * 1000 / _
                            (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                            RotationGraphValues(Count - 1, 2)

                        End If

                        RotationGraphValues(Count, 3) = ((RotationGraphValues(Count, 1)) ^ 2 + _
                            (RotationGraphValues(Count, 2)) ^ 2) ^ 0.5
                    Next Count
                End If
            Else
                ' With one support, a single forward pass runs from the support to the beam end,
                ' using the same step rules.
                For Count = ReferenceSupportDistance + 1 To SectionLength
                    If Count = ReferenceSupportDistance + 1 Then
                        RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                        (TempMoment(Count, 1))) * 1000 / _
                        (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                        RotationGraphValues(Count - 1, 1)

                        RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                        (TempMoment(Count, 2))) * 1000 / _
                        (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                        RotationGraphValues(Count - 1, 2)

                    Else
                        RotationGraphValues(Count, 1) = ((TempMoment(Count, 1)) + _
                        (TempMoment(Count - 1, 1))) * 1000 / _
                        (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX) + _
                        RotationGraphValues(Count - 1, 1)

                        RotationGraphValues(Count, 2) = ((TempMoment(Count, 2)) + _
                        (TempMoment(Count - 1, 2))) * 1000 / _
                        (2 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY) + _
                        RotationGraphValues(Count - 1, 2)

                    End If

                    RotationGraphValues(Count, 3) = ((RotationGraphValues(Count, 1)) ^ 2 + _
                        (RotationGraphValues(Count, 2)) ^ 2) ^ 0.5
                Next Count
            End If
        Catch ex As Exception
            Throw
        End Try
    End Sub
    'This procedure calculates the deflection values on different positions between the support and consider this value as deflection 
    'value at maximum bending moment position..
    'This procedure called from the procedure RotationDeflectionValues()
    Private Sub GetDeflectionValue(ByVal ReferenceSupportDistance As Double)
        Dim SectionLength As Double
        Dim TempMoment(1, 2) As Double
        Dim Count As Double
        Try
            ' Deflection integrates the rotation rows with a step of one row and no extra factor.
            ' It starts from the zero that ReDim left at the reference row.
            SectionLength = frm.Beams.Section1.SectionLength * 1000

            'Values of deflection in the plane of bending are stored in array from support position to maximum bending moment position.
            'Here deflection value at maximum bending moment position is considered as deflection value at hinged support
            'which is zero theoritically 
            For Count = ReferenceSupportDistance - 1 To 0 Step -1

                ' Backward trapezoid step: deflection(i) = deflection(i+1) -
                ' (rotation(i)+rotation(i+1))/2. For example, rotations of 0.4 and 0.6 lower the
                ' deflection by 0.5 for that row.
                DeflectionGraphValues(Count, 1) = -((RotationGraphValues(Count, 1)) + _
                (RotationGraphValues(Count + 1, 1))) / 2 + _
                DeflectionGraphValues(Count + 1, 1)

                DeflectionGraphValues(Count, 2) = -((RotationGraphValues(Count, 2)) + _
                (RotationGraphValues(Count + 1, 2))) / 2 + _
                DeflectionGraphValues(Count + 1, 2)

                DeflectionGraphValues(Count, 3) = ((DeflectionGraphValues(Count, 1)) ^ 2 + _
                (DeflectionGraphValues(Count, 2)) ^ 2) ^ 0.5

            Next Count


            ' Forward pass to the beam end. Unlike the rotation pass, even the first step averages
            ' with the reference row. A second support gets no special handling here; the caller
            ' zeroes its row afterwards.
            For Count = ReferenceSupportDistance + 1 To SectionLength

                DeflectionGraphValues(Count, 1) = ((RotationGraphValues(Count, 1)) + _
                (RotationGraphValues(Count - 1, 1))) / 2 + _
                DeflectionGraphValues(Count - 1, 1)

                DeflectionGraphValues(Count, 2) = ((RotationGraphValues(Count, 2)) + _
                (RotationGraphValues(Count - 1, 2))) / 2 + _
                DeflectionGraphValues(Count - 1, 2)

                ' Resultant deflection magnitude of the two planes.
                DeflectionGraphValues(Count, 3) = ((DeflectionGraphValues(Count, 1)) ^ 2 + _
                (DeflectionGraphValues(Count, 2)) ^ 2) ^ 0.5

            Next Count

        Catch ex As Exception
            Throw
        End Try
    End Sub
    ''' <summary>
    ''' Closed-form rotation at the first support of a beam resting on two supports, summed from
    ''' three parts: loads between the supports, the end moment from the overhang before the first
    ''' support, and the end moment from the overhang after the second. Only the
    ''' FirstSupportDistance row of RotationGraphValues is written.
    ''' </summary>
    Private Sub GetRotationForSimplySupportedBeam()
        Dim Count As Short
        Dim Loadcount As Short
        Dim FirstSupportDistance As Double
        Dim SecondSupportDistance As Double
        Dim SectionLength As Double
        Dim LoadDistance As Double
        Dim a1 As Double
        Dim b1 As Double
        Dim L1 As Double
        Dim BeamWeight As Double
        Dim Slope1(2) As Double
        Dim Slope2(2) As Double
        Dim Slope3(2) As Double
        Dim IntegralOfMoment(2) As Double
        Try
            With frm.Beams
                Loadcount = .LoadCount
                SectionLength = .Section1.SectionLength * 1000
                ' Distances are scaled by 1000 like the array rows but are not rounded here. L1 is
                ' the span between the two supports.
                FirstSupportDistance = .Items(1).SupportDistance * 1000
                SecondSupportDistance = .Items(2).SupportDistance * 1000
                L1 = SecondSupportDistance - FirstSupportDistance
                ' The beam weight times 9.81, spread evenly over the scaled section length, gives
                ' a uniform load per unit of length. It is added only to the XY plane (index 1).
                BeamWeight = GetBeamWeight() * 9.81
                BeamWeight = BeamWeight / (SectionLength)

                ReDim Slope1(2)

                'Slope due to internal force i.e. slope occured due to the load on simply supported beam except uniformly
                'distributed weight of the beam
                Slope1(1) = 0
                Slope1(2) = 0
                ' Loads are read from Loads(1) to Loads(LoadCount). None are read when LoadCount
                ' is 0.
                For Count = 1 To Loadcount
                    LoadDistance = frm.Beams.Loads(Count).LoadDistance * 1000
                    ' a1 is the load's distance from the first support and b1 its distance to the
                    ' second. Outside the span, one of them is negative.
                    a1 = LoadDistance - FirstSupportDistance
                    b1 = SecondSupportDistance - LoadDistance
                    ' A load exactly on a support counts as inside the span. The overhang loops
                    ' use strict comparisons, so no load is counted twice.
                    If LoadDistance >= FirstSupportDistance And LoadDistance <= SecondSupportDistance Then
                        ' For a point load P at distance a in a span L, the slope at the left end
                        ' is -P*a*b*(2L-a)/(6*L*E*I). For example, P=1000 at mid-span of L=2000
                        ' (a=b=1000) gives -2.5e8/(E*I), which equals -P*L^2/16/(E*I).
                        Slope1(1) = Slope1(1) + (-frm.Beams.Loads(Count).RadialForce_XYPlane * a1 * b1 * _
                                   (2 * L1 - a1)) / (6 * L1 * frm.Beams.ModulusOfElasticity * _
                                   frm.Beams.Section1.MomentOfInertia_XX)

                        Slope1(2) = Slope1(2) + (-frm.Beams.Loads(Count).RadialForce_XZPlane * a1 * b1 * _
                                   (2 * L1 - a1)) / (6 * L1 * frm.Beams.ModulusOfElasticity * _
                                   frm.Beams.Section1.MomentOfInertia_YY)

                        ' For an applied moment M, scaled by 1000, at distance a, the slope at the
                        ' left end is M*(L/3 + a^2/(2L) - a)/(E*I).
                        Slope1(1) = Slope1(1) + ((frm.Beams.Loads(Count).BendingMoment_XYPlane * 1000 * L1) / 3 + _
                                    (frm.Beams.Loads(Count).BendingMoment_XYPlane * 1000 * a1 ^ 2) / (2 * L1) - _
                                    frm.Beams.Loads(Count).BendingMoment_XYPlane * 1000 * a1) / _
                                    (frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX)

                        Slope1(2) = Slope1(2) + ((frm.Beams.Loads(Count).BendingMoment_XZPlane * 1000 * L1) / 3 + _
                                    (frm.Beams.Loads(Count).BendingMoment_XZPlane * 1000 * a1 ^ 2) / (2 * L1) - _
                                    frm.Beams.Loads(Count).BendingMoment_XZPlane * 1000 * a1) / _
                                    (frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_YY)
                    End If

                Next Count
                'Slope due to uniformly distributed weight of the beam.
                Slope1(1) = Slope1(1) + (-BeamWeight * L1 ^ 3 / (24 * frm.Beams.ModulusOfElasticity * frm.Beams.Section1.MomentOfInertia_XX))


                ' Slope2 comes from the moment at the first support caused by everything to its
                ' left, including the self-weight of that overhang, w*x^2/2.
                IntegralOfMoment(1) = 0
                IntegralOfMoment(2) = 0
                Slope2(1) = 0
                Slope2(2) = 0

                'Due to internal force upto the first support positon
                For Count = 1 To Loadcount
                    LoadDistance = frm.Beams.Loads(Count).LoadDistance * 1000
                    a1 = LoadDistance - FirstSupportDistance
                    b1 = SecondSupportDistance - LoadDistance
                    If LoadDistance < FirstSupportDistance Then
                        ' For these loads a1 is negative, so -P*a1 is the lever-arm moment about
                        ' the first support; any applied moment is added to it.
                        IntegralOfMoment(1) = IntegralOfMoment(1) + (-frm.Beams.Loads(Count).RadialForce_XYPlane * a1 + _
                                              frm.Beams.Loads(Count).BendingMoment_XYPlane * 1000)
                        IntegralOfMoment(2) = IntegralOfMoment(2) + (-frm.Beams.Loads(Count).RadialForce_XZPlane * a1 + _
                                              frm.Beams.Loads(Count).BendingMoment_XZPlane * 1000)
                    End If
                Next Count
                IntegralOfMoment(1) = IntegralOfMoment(1) + BeamWeight * FirstSupportDistance ^ 2 / 2

                ' An end moment Mo at the near end of the span gives a slope of Mo*L/(3*E*I)
                ' there.
                Slope2(1) = (IntegralOfMoment(1) * L1) / (3 * frm.Beams.ModulusOfElasticity * _
                           frm.Beams.Section1.MomentOfInertia_XX)
                Slope2(2) = (IntegralOfMoment(2) * L1) / (3 * frm.Beams.ModulusOfElasticity * _
                          frm.Beams.Section1.MomentOfInertia_YY)

                'Due to internal force after the first support positon
                IntegralOfMoment(1) = 0
                IntegralOfMoment(2) = 0
                Slope3(1) = 0
                Slope3(2) = 0
                ' Slope3 comes from the moment at the second support caused by loads beyond it,
                ' where b1 is negative, plus the self-weight of the right overhang.
                For Count = 1 To Loadcount
                    LoadDistance = frm.Beams.Loads(Count).LoadDistance * 1000
                    a1 = LoadDistance - FirstSupportDistance
                    b1 = SecondSupportDistance - LoadDistance
                    If LoadDistance > SecondSupportDistance Then
                        IntegralOfMoment(1) = IntegralOfMoment(1) + (-frm.Beams.Loads(Count).RadialForce_XYPlane * _
                                              b1 + -frm.Beams.Loads(Count).BendingMoment_XYPlane * 1000)
                        IntegralOfMoment(2) = IntegralOfMoment(2) + (-frm.Beams.Loads(Count).RadialForce_XZPlane * _
                                              b1 + -frm.Beams.Loads(Count).BendingMoment_XZPlane * 1000)
                    End If
                Next Count
                IntegralOfMoment(1) = IntegralOfMoment(1) + BeamWeight * (SectionLength - SecondSupportDistance) ^ 2 / 2

                ' An end moment at the far end gives Mo*L/(6*E*I) at the near support, which is
                ' half the near-end factor.
                Slope3(1) = (IntegralOfMoment(1) * L1) / (6 * frm.Beams.ModulusOfElasticity * _
                            frm.Beams.Section1.MomentOfInertia_XX)
                Slope3(2) = (IntegralOfMoment(2) * L1) / (6 * frm.Beams.ModulusOfElasticity * _
                            frm.Beams.Section1.MomentOfInertia_YY)

                ' The three parts add up in the first-support row. RotationDeflectionValues then
                ' uses this value as the seed for the integration.
                RotationGraphValues(FirstSupportDistance, 1) = Slope2(1) + Slope1(1) + Slope3(1)
                RotationGraphValues(FirstSupportDistance, 2) = Slope2(2) + Slope1(2) + Slope3(2)
                RotationGraphValues(FirstSupportDistance, 3) = (RotationGraphValues(FirstSupportDistance, 1) ^ 2 + _
                                     RotationGraphValues(FirstSupportDistance, 2) ^ 2) ^ 0.5
            End With
        Catch ex As Exception
            Throw
        End Try
    End Sub
End Module
End Namespace
