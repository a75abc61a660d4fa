' Computes support reactions and end moments for a two-support beam where one support is clamped
' and the other is simple, treating the clamped end's moment as the unknown.
' CalculationsForIndeterminateBeam picks the branch by asking modCalculations whether support 1 is
' fixed. Each branch reads loads, supports, section and modulus from frm.Beams. It sums the
' rotation the clamped end would have if it were pinned, turns that rotation into the restraining
' moment, and then balances moments and forces to get both reactions. Results are written back
' onto the two support objects per plane (XY and XZ), with self-weight acting in XY only.
Option Strict On
Option Explicit On

Imports PriteRa.clsCalculationSEERBeams
Imports PriteRa.CalculationReturnValues.Beam
Imports SEERModel.BeamSupportModel
Imports SEERModel.LoadModel

Namespace Beam
Friend Module modCalculationsForIndeterminateBeam
    ''' <summary>
    ''' Every calculation in this module reads its input from, and writes its results to, the Beams
    ''' object of this form instance.
    ''' </summary>
    Private frm As New Beam.frmBeams

    ''' <summary>
    ''' Each branch traps its own exceptions, and its Boolean result is not passed on, so this
    ''' returns True whenever the branch call returns.
    ''' </summary>
    Public Function CalculationsForIndeterminateBeam() As Boolean
        Try
            ' Only support 1 is tested; when it is not fixed, support 2 is taken to be the clamped
            ' one.
            If modCalculations.IsSupportFixed(1) Then
                Call FirstFixedSupportCalculations()
            Else
                Call SecondFixedSupportCalculations()
            End If
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Handles support 1 clamped and support 2 simple. Lengths are scaled by 1000 and kept in that
    ''' unit throughout; entered load moments are scaled by 1000 to match, and the computed support
    ''' moments come out divided back by 1000. Mo and FTotal are sized by SupportCount but indexed
    ''' up to 2, so fewer than two supports throws and returns False.
    ''' </summary>
    Private Function FirstFixedSupportCalculations() As Boolean
        Try
            Dim f As SEERBeams = frm.Beams
            Dim n As Short = f.SupportCount
            Dim nn As Short = f.LoadCount
            Dim L As Double = f.Section1.SectionLength * 1000.0#
            Dim x1 As Double = f(1).SupportDistance * 1000.0#
            Dim x2 As Double = f(2).SupportDistance * 1000.0#
            Dim dx = x2 - x1
            ' Mass times 9.81 gives the self-weight force. w1 spreads it evenly over the full
            ' section length, so overhangs on both sides carry their share.
            Dim W As Double = modCalculations.GetBeamWeight() * 9.81
            Dim w1 As Double = W / L
            Dim Fa1 As Double, Fa2 As Double
            Dim Ma1 As Double, Ma2 As Double
            Dim Ml(nn, 2) As Double
            Dim Fl(nn, 2) As Double
            Dim Mo(n, 2) As Double
            Dim FTotal(n, 2) As Double
            Dim Fl1(2) As Double
            Dim Fl2(2) As Double
            Dim Mw As Double, delta_Mw As Double
            Dim Fe As Double, FT1 As Double, FT2 As Double
            Dim Ma_Yx3 As Double, Ma_Yx12 As Double
            Dim d As Double
            Fe = 0.0#
            ' First pass finds, for each load on or right of support 1, the rotation at support 1
            ' of the span x1..x2 treated as simply supported. Loads left of support 1 keep zero Fl
            ' and Ml entries here and are handled after the reactions are found.
            For i As Short = 1 To nn
                Fl1(1) = 0.0#
                Fl1(2) = 0.0#
                Fl2(1) = 0.0#
                Fl2(2) = 0.0#
                d = f.Loads(i).LoadDistance * 1000.0#
                If d >= x1 Then
                    If d <= x2 Then
                        ' For a point force at a = d - x1 inside the span, the slope at the left
                        ' end is P·a·b·(dx + b)/(6·dx·E·I) with b = dx - a, so 2·dx - a equals dx
                        ' + b. XY uses MomentOfInertia_XX and XZ uses MomentOfInertia_YY.
                        Fl(i, 1) = f.Loads(i).RadialForce_XYPlane * (d - x1) * (dx - (d - x1)) * (2 * dx - (d - x1)) / (6 * dx * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Fl(i, 2) = f.Loads(i).RadialForce_XZPlane * (d - x1) * (dx - (d - x1)) * (2 * dx - (d - x1)) / (6 * dx * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                        ' Rotation at support 1 from a concentrated moment inside the span, with
                        ' the moment scaled by 1000 to the length unit.
                        Ml(i, 1) = (-(f.Loads(i).BendingMoment_XYPlane * 1000.0# * dx / 3) + -(f.Loads(i).BendingMoment_XYPlane * 1000.0# * ((d - x1) ^ 2)) / (2 * dx) - -f.Loads(i).BendingMoment_XYPlane * 1000.0# * (d - x1)) / (f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Ml(i, 2) = (-(f.Loads(i).BendingMoment_XZPlane * 1000.0# * dx / 3) + -(f.Loads(i).BendingMoment_XZPlane * 1000.0# * ((d - x1) ^ 2)) / (2 * dx) - -f.Loads(i).BendingMoment_XZPlane * 1000.0# * (d - x1)) / (f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                    Else
                        ' For a load on the overhang beyond support 2, its force times (x2 - d),
                        ' which is negative here, is the moment it puts on support 2. An end
                        ' moment M on a span of length dx turns the opposite end by M·dx/(6·E·I).
                        Fl1(1) = f.Loads(i).BendingMoment_XYPlane
                        Fl1(2) = f.Loads(i).BendingMoment_XZPlane
                        Fl2(1) = f.Loads(i).RadialForce_XYPlane * (x2 - d)
                        Fl2(2) = f.Loads(i).RadialForce_XZPlane * (x2 - d)
                        Ml(i, 1) = Fl1(1) * 1000.0# * dx / (6 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Ml(i, 2) = Fl1(2) * 1000.0# * dx / (6 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                        Fl(i, 1) = Fl2(1) * dx / (6 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Fl(i, 2) = Fl2(2) * dx / (6 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                    End If
                End If
                ' FTotal(1, ·) accumulates the free rotation at support 1 for each plane.
                FTotal(1, 1) = FTotal(1, 1) + Fl(i, 1) + Ml(i, 1)
                FTotal(1, 2) = FTotal(1, 2) + Fl(i, 2) + Ml(i, 2)
            Next
            ' Fe is the moment about support 2 of the self-weight beyond it. Fe and the span's own
            ' uniform-load slope w·dx³/(24·E·I) are added to XY only.
            Fe = w1 * (L - x2) ^ 2 / 2
            FTotal(1, 1) += -Fe * dx / (6 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
            FTotal(1, 1) += w1 * dx ^ 3 / (24 * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
            ' A moment M at the near end of a span turns it by M·dx/(3·E·I), so dividing the free
            ' rotation by dx·1000/(3·E·I) gives the clamping moment that cancels it, divided by
            ' 1000. Example: with self-weight only, x1 = 0, dx = L = 1000 and w1 = 0.01, the
            ' rotation is 1e7/(24·E·I) and Mw = 1.25, which is w·dx²/8 = 1250 divided by 1000.
            Ma_Yx12 = dx * 1000.0# / (3 * f.ModulusOfElasticity)
            Mw = FTotal(1, 1) / (Ma_Yx12 / f.Section1.MomentOfInertia_XX)
            delta_Mw = FTotal(1, 2) / (Ma_Yx12 / f.Section1.MomentOfInertia_YY)
            FT1 = 0.0#
            FT2 = 0.0#
            ' Sums the moments about support 1 of every load on or right of it; entered moments
            ' carry the opposite sign to the force terms.
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d >= x1 Then
                    FT1 += f.Loads(i).RadialForce_XYPlane * (d - x1) - f.Loads(i).BendingMoment_XYPlane * 1000.0#
                    FT2 += f.Loads(i).RadialForce_XZPlane * (d - x1) - f.Loads(i).BendingMoment_XZPlane * 1000.0#
                End If
            Next
            ' Adds the self-weight between support 1 and the beam end; the weight left of support
            ' 1 is brought in later through Ma_Yx3.
            FT1 += w1 * (L - x1) ^ 2 / 2
            ' Moment balance about support 1, with the clamping moment included, gives the simple
            ' support's reaction. In the example, FT1 = 0.01·1000²/2 = 5000, so Mo(2,1) = (5000 -
            ' 1250)/1000 = 3.75.
            Mo(2, 1) = (-(Mw * 1000.0#) + FT1) / dx
            Mo(2, 2) = (-(delta_Mw * 1000.0#) + FT2) / dx
            Fa1 = 0.0#
            Fa2 = 0.0#
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d >= x1 Then
                    Fa1 += f.Loads(i).RadialForce_XYPlane
                    Fa2 += f.Loads(i).RadialForce_XZPlane
                End If
            Next
            ' Vertical balance gives support 1 the loads right of it plus the full self-weight,
            ' less what support 2 carries: 10 - 3.75 = 6.25 in the example. Forces left of support
            ' 1 are added below.
            Mo(1, 1) = -Mo(2, 1) + Fa1 + W
            Mo(1, 2) = -Mo(2, 2) + Fa2
            Fa1 = 0.0#
            Fa2 = 0.0#
            Ma1 = 0.0#
            Ma2 = 0.0#
            ' Loads left of support 1 act on the clamp like a cantilever. Their forces go straight
            ' into its reaction, and their moments about it (entered moment plus force times lever
            ' arm divided by 1000) are subtracted from its clamping moment.
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d < x1 Then
                    Fa1 += f.Loads(i).RadialForce_XYPlane
                    Fa2 += f.Loads(i).RadialForce_XZPlane
                    Ma1 += f.Loads(i).BendingMoment_XYPlane + f.Loads(i).RadialForce_XYPlane * (x1 - d) / 1000.0#
                    Ma2 += f.Loads(i).BendingMoment_XZPlane + f.Loads(i).RadialForce_XZPlane * (x1 - d) / 1000.0#
                End If
            Next
            ' Moment about support 1 of the self-weight left of it, in the same divided-by-1000
            ' scale as Mw.
            Ma_Yx3 = -(w1 * (x1 ^ 2) / 2000.0#)
            Mw = Mw + Ma_Yx3
            Mo(1, 1) += Fa1
            Mo(1, 2) += Fa2
            Mw += -Ma1
            delta_Mw += -Ma2
            f(1).Moment_XYPlane = Mw
            f(1).Moment_XZPlane = delta_Mw
            f(1).Reaction_XYPlane = Mo(1, 1)
            f(1).Reaction_XZPlane = Mo(1, 2)
            ' The simple support carries no moment.
            f(2).Moment_XYPlane = 0.0#
            f(2).Moment_XZPlane = 0.0#
            f(2).Reaction_XYPlane = Mo(2, 1)
            f(2).Reaction_XZPlane = Mo(2, 2)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors the first branch with support 2 clamped and support 1 simple. Rotations are taken at
    ''' support 2, loads beyond support 2 are left out of the rotation and moment sums and added
    ''' afterwards, and the clamping moment enters with the opposite sign.
    ''' </summary>
    Private Function SecondFixedSupportCalculations() As Boolean
        Try
            Dim f As SEERBeams = frm.Beams
            Dim n As Short = f.SupportCount
            Dim nn As Short = f.LoadCount
            Dim L As Double = f.Section1.SectionLength * 1000.0#
            Dim x1 As Double = f(1).SupportDistance * 1000.0#
            Dim x2 As Double = f(2).SupportDistance * 1000.0#
            Dim dx As Double = x2 - x1
            Dim W As Double = modCalculations.GetBeamWeight() * 9.81
            Dim w1 As Double = W / L
            Dim Fa1 As Double, Fa2 As Double
            Dim Ma As Double, Ma1 As Double, Ma2 As Double
            Dim Fe As Double, FT1 As Double, FT2 As Double
            Dim Ml(nn, 2) As Double
            Dim Fl(nn, 2) As Double
            Dim Mo(n, 2) As Double
            Dim Fl1(2) As Double
            Dim Fl2(2) As Double
            Dim FTotal(n, 2) As Double
            Dim Mw As Double, delta_Mw As Double
            Dim d As Double
            Dim Mo_Yx12 As Double
            For i As Short = 1 To nn
                Fl1(1) = 0.0#
                Fl1(2) = 0.0#
                Fl2(1) = 0.0#
                Fl2(2) = 0.0#
                d = f.Loads(i).LoadDistance * 1000.0#
                ' Loads past support 2 get no entries here. Loads left of support 1 affect the
                ' span only through the end moment they apply at support 1.
                If d <= x2 Then
                    If d >= x1 Then
                        ' For a point force inside the span, the slope at the right end is
                        ' P·a·(dx² - a²)/(6·dx·E·I) with a = d - x1, taken with the opposite sign
                        ' to the left-end slope.
                        Fl(i, 1) = -(f.Loads(i).RadialForce_XYPlane * (d - x1) * (dx ^ 2 - (d - x1) ^ 2)) / (6.0# * dx * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Fl(i, 2) = -(f.Loads(i).RadialForce_XZPlane * (d - x1) * (dx ^ 2 - (d - x1) ^ 2)) / (6.0# * dx * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                        With f.Loads(i)
                            Ml(i, 1) = -(.BendingMoment_XYPlane * 1000.0# * dx / 2.0# - f.Loads(i).BendingMoment_XYPlane * 1000.0# * (dx - (d - x1)) + f.Loads(i).BendingMoment_XYPlane * 1000.0# * dx / 3.0# + f.Loads(i).BendingMoment_XYPlane * 1000.0# * ((d - x1) ^ 2) / (2.0# * dx) - f.Loads(i).BendingMoment_XYPlane * 1000.0# * (d - x1)) / (f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                            Ml(i, 2) = -(.BendingMoment_XZPlane * 1000.0# * dx / 2.0# - f.Loads(i).BendingMoment_XZPlane * 1000.0# * (dx - (d - x1)) + f.Loads(i).BendingMoment_XZPlane * 1000.0# * dx / 3.0# + f.Loads(i).BendingMoment_XZPlane * 1000.0# * ((d - x1) ^ 2) / (2.0# * dx) - f.Loads(i).BendingMoment_XZPlane * 1000.0# * (d - x1)) / (f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                        End With
                    Else
                        ' For a load on the overhang left of support 1, the entered moment is
                        ' scaled by 1000 inside Fl1 rather than in Ml, and the force's moment
                        ' about support 1 is force times (x1 - d). Each of these turns the far end
                        ' of the span by M·dx/(6·E·I).
                        Fl1(1) = f.Loads(i).BendingMoment_XYPlane * 1000.0#
                        Fl1(2) = f.Loads(i).BendingMoment_XZPlane * 1000.0#
                        Fl2(1) = f.Loads(i).RadialForce_XYPlane * (x1 - d)
                        Fl2(2) = f.Loads(i).RadialForce_XZPlane * (x1 - d)
                        Ml(i, 1) = Fl1(1) * dx / (6.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Ml(i, 2) = Fl1(2) * dx / (6.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                        Fl(i, 1) = Fl2(1) * dx / (6.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
                        Fl(i, 2) = Fl2(2) * dx / (6.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_YY)
                    End If
                End If
                FTotal(2, 1) = FTotal(2, 1) + Fl(i, 1) + Ml(i, 1)
                FTotal(2, 2) = FTotal(2, 2) + Fl(i, 2) + Ml(i, 2)
            Next
            ' The self-weight left of support 1 loads that end with Fe, and the span's own uniform
            ' load adds w·dx³/(24·E·I) with the opposite sign to the first branch; both apply to
            ' XY only.
            Fe = w1 * x1 ^ 2 / 2.0#
            FTotal(2, 1) += Fe * dx / (6.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX)
            FTotal(2, 1) += -(w1 * dx ^ 3 / (24.0# * f.ModulusOfElasticity * f.Section1.MomentOfInertia_XX))
            ' Moment about support 2 of the self-weight beyond it, already divided by 1000; it
            ' joins Mw at the end along with the other overhang loads.
            Ma = w1 * (L - x2) ^ 2 / 2000.0#
            Mo_Yx12 = dx * 1000.0# / (3.0# * f.ModulusOfElasticity)
            Mw = FTotal(2, 1) / (Mo_Yx12 / f.Section1.MomentOfInertia_XX)
            delta_Mw = FTotal(2, 2) / (Mo_Yx12 / f.Section1.MomentOfInertia_YY)
            FT1 = 0.0#
            FT2 = 0.0#
            ' Moments about support 2 of loads at or left of it, plus the self-weight from the
            ' beam start up to support 2, give the simple support's reaction by moment balance.
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d <= x2 Then
                    FT1 += f.Loads(i).RadialForce_XYPlane * (x2 - d) + f.Loads(i).BendingMoment_XYPlane * 1000.0#
                    FT2 += f.Loads(i).RadialForce_XZPlane * (x2 - d) + f.Loads(i).BendingMoment_XZPlane * 1000.0#
                End If
            Next
            FT1 += w1 * x2 ^ 2 / 2.0#
            Mo(1, 1) = (Mw * 1000.0# + FT1) / dx
            Mo(1, 2) = (delta_Mw * 1000.0# + FT2) / dx
            Fa1 = 0.0#
            Fa2 = 0.0#
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d <= x2 Then
                    Fa1 = Fa1 + f.Loads(i).RadialForce_XYPlane
                    Fa2 = Fa2 + f.Loads(i).RadialForce_XZPlane
                End If
            Next
            ' Support 2 takes the rest of the loads at or left of it and the whole self-weight;
            ' loads beyond it are added next.
            Mo(2, 1) = -Mo(1, 1) + Fa1 + W
            Mo(2, 2) = -Mo(1, 2) + Fa2
            Fa1 = 0.0#
            Fa2 = 0.0#
            Ma1 = 0.0#
            Ma2 = 0.0#
            ' For loads past support 2, x2 - d is negative, so their force terms have the opposite
            ' sign to the left-overhang case in the first branch.
            For i As Short = 1 To nn
                d = f.Loads(i).LoadDistance * 1000.0#
                If d > x2 Then
                    Fa1 += f.Loads(i).RadialForce_XYPlane
                    Fa2 += f.Loads(i).RadialForce_XZPlane
                    Ma1 += f.Loads(i).BendingMoment_XYPlane + f.Loads(i).RadialForce_XYPlane * (x2 - d) / 1000.0#
                    Ma2 += f.Loads(i).BendingMoment_XZPlane + f.Loads(i).RadialForce_XZPlane * (x2 - d) / 1000.0#
                End If
            Next
            Mo(2, 1) = Mo(2, 1) + Fa1
            Mo(2, 2) = Mo(2, 2) + Fa2
            Mw += -Ma1 + Ma
            delta_Mw += -Ma2
            ' Support 1 is the simple support here and carries no moment.
            f(1).Moment_XYPlane = 0.0#
            f(1).Moment_XZPlane = 0.0#
            f(1).Reaction_XYPlane = Mo(1, 1)
            f(1).Reaction_XZPlane = Mo(1, 2)
            f(2).Moment_XYPlane = Mw
            f(2).Moment_XZPlane = delta_Mw
            f(2).Reaction_XYPlane = Mo(2, 1)
            f(2).Reaction_XZPlane = Mo(2, 2)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
End Namespace
