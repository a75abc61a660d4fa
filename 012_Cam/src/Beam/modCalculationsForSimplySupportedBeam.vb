' Finds the two reactions of a beam resting on two simple supports, in the XY and XZ planes, by
' taking moments about support 1 and then balancing forces. It writes them onto the supports in
' frm.Beams with zero support moments, and self-weight acts in XY only.
Option Strict On
Option Explicit On

Imports PriteRa.clsCalculationSEERBeams
Imports PriteRa.CalculationReturnValues.Beam
Imports SEERModel.BeamSupportModel
Imports SEERModel.LoadModel

Namespace Beam
Module modCalculationsForSimplySupportedBeam
    Private frm As New Beam.frmBeams

    Public Function CalculationsForSimplySupportedBeam() As Boolean
        Try
            Return Calculate()
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function Calculate() As Boolean
        Try
            Dim f As SEERBeams = frm.Beams
            Dim n As Short = f.SupportCount
            Dim nn As Short = f.LoadCount
            Dim L As Double = f.Section1.SectionLength * 1000.0#
            Dim x1 As Double = f(1).SupportDistance * 1000.0#
            Dim dx As Double = f(2).SupportDistance * 1000.0# - x1
            Dim W As Double = modCalculations.GetBeamWeight() * 9.81
            Dim w1 As Double = W / L
            Dim i As Integer
            Dim d As Double
            Dim FT(2) As Double
            Dim Mt(2) As Double
            Dim Ma1 As Double, Ma2 As Double
            Dim FA(2) As Double
            Dim MA(2, 2) As Double
            Dim FAOut(2, 2) As Double
            FT(1) = 0.0#
            FT(2) = 0.0#
            Mt(1) = 0.0#
            Mt(2) = 0.0#
            ' Lever arms are measured from support 1, so loads left of it give negative terms;
            ' entered bending moments are summed with the opposite sign.
            For i = 1 To nn
                d = f.Loads(CShort(i)).LoadDistance * 1000.0# - x1
                FT(1) = FT(1) + f.Loads(CShort(i)).RadialForce_XYPlane * d / 1000.0#
                FT(2) = FT(2) + f.Loads(CShort(i)).RadialForce_XZPlane * d / 1000.0#
                Mt(1) = Mt(1) + -f.Loads(CShort(i)).BendingMoment_XYPlane
                Mt(2) = Mt(2) + -f.Loads(CShort(i)).BendingMoment_XZPlane
            Next
            ' Moments about support 1 of the self-weight left and right of it, divided by 1000
            ' like the force terms.
            Ma1 = -w1 * x1 ^ 2 / 2000.0#
            Ma2 = w1 * (L - x1) ^ 2 / 2000.0#
            FA(1) = FT(1) + Mt(1) + Ma1 + Ma2
            FA(2) = FT(2) + Mt(2)
            ' Moment balance about support 1 gives support 2's reaction, and vertical balance
            ' gives support 1's. Example: with no loads, W = 10 over L = 1000, x1 = 0 and dx =
            ' 1000, Ma2 = 0.01·1000²/2000 = 5 and MA(2,1) = 5, so support 1 takes 10 - 5 = 5 when
            ' the load total is zero.
            MA(2, 1) = FA(1) * 1000.0# / dx
            MA(2, 2) = FA(2) * 1000.0# / dx
            MA(1, 1) = modCalculations.GetTotalRadialForce(1) + W - MA(2, 1)
            MA(1, 2) = modCalculations.GetTotalRadialForce(2) - MA(2, 2)
            f(1).Moment_XYPlane = 0.0#
            f(1).Moment_XZPlane = 0.0#
            f(1).Reaction_XYPlane = MA(1, 1)
            f(1).Reaction_XZPlane = MA(1, 2)
            f(2).Moment_XYPlane = 0.0#
            f(2).Moment_XZPlane = 0.0#
            f(2).Reaction_XYPlane = MA(2, 1)
            f(2).Reaction_XZPlane = MA(2, 2)
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
End Namespace
