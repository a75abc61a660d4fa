' Computes the reaction and moment at a single support that carries the whole beam as a
' cantilever, and writes them onto support 1 of frm.Beams for each plane. The reaction per plane
' is that plane's load total from modCalculations, with self-weight added in XY. The moment is the
' sum of force times lever arm about the support, less the entered bending-moment totals.
Option Strict On
Option Explicit On

Imports PriteRa.clsCalculationSEERBeams
Imports PriteRa.CalculationReturnValues.Beam

Namespace Beam
Friend Module modCalculationsForOneSupport
    Private frm As New Beam.frmBeams

    Public Function CalculationsForOneSupport() As Boolean
        Try
            Return Calculate()
        Catch ex As Exception
            Return False
        End Try
    End Function

    Private Function Calculate() As Boolean
        Dim i As Short
        Dim x1 As Double, W As Double, w1 As Double, L As Double
        Dim Fa As Double
        Dim Ma As Double
        Dim d As Double
        Dim Fa1 As Double
        Dim Fa2 As Double
        Dim Ma1 As Double
        Dim Ma2 As Double
        Dim Mt1 As Double
        Dim Mt2 As Double
        Dim Theta1 As Double
        Dim Theta2 As Double
        Try
            x1 = frm.Beams(1).SupportDistance * 1000.0#
            W = modCalculations.GetBeamWeight() * 9.81
            L = frm.Beams.Section1.SectionLength * 1000.0#
            w1 = W / L
            ' Fa and Ma hold the force totals for planes 1 and 2. The results end up in Ma1/Ma2 as
            ' reactions and in Fa1/Fa2 as moments.
            Fa = modCalculations.GetTotalRadialForce(1)
            Ma = modCalculations.GetTotalRadialForce(2)
            Mt1 = modCalculations.GetTotalBendingMoment(1)
            Mt2 = modCalculations.GetTotalBendingMoment(2)
            Ma1 = Fa + W
            Ma2 = Ma
            Fa1 = 0.0#
            Fa2 = 0.0#
            With frm.Beams
                For i = 1 To .LoadCount
                    d = .Loads(i).LoadDistance * 1000.0#
                    Fa1 += .Loads(i).RadialForce_XYPlane * (d - x1)
                    Fa2 += .Loads(i).RadialForce_XZPlane * (d - x1)
                Next i
            End With
            ' The self-weight left and right of x1 turns about the support in opposite senses; for
            ' example, x1 = 0 leaves only w1·L²/2. Dividing by 1000 brings the lever arms back to
            ' the moment unit.
            Fa1 = Fa1 + -w1 * x1 ^ 2 / 2.0# + w1 * (L - x1) ^ 2 / 2.0#
            Fa1 = Fa1 / 1000.0# - Mt1
            Fa2 = Fa2 / 1000.0# - Mt2
            With frm.Beams(1)
                .Reaction_XYPlane = Ma1
                .Reaction_XZPlane = Ma2
                .Moment_XYPlane = Fa1
                .Moment_XZPlane = Fa2
                .Rotation_XYPlane = Theta1
                .Rotation_XZPlane = Theta2
            End With
            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function
End Module
End Namespace
