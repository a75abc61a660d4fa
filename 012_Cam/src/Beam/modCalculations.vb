' Entry point and helpers for beam analysis. StartBeamCalculations stores the beam weight and
' zeroes earlier results, then picks a solver by support count and fixity. The other functions
' read the shared beam model to give the weight, the support span, fixity and per-plane load
' totals. DrawGraph plots a value series as a connected polyline.
Imports PriteRa
Imports SEERModel

Namespace Beam
Module modCalculations
  Private frm As New frmBeams

  ''' <summary>
  ''' The weight is stored and old results are cleared before dispatch. A support count other than 1
  ''' or 2 leaves result False.
  ''' </summary>
  Public Function StartBeamCalculations() As Boolean
    Dim result As Boolean
    Try
      frm.Beams.BeamWeight = GetBeamWeight()
      Call ClearVariables()
      Select Case frm.Beams.SupportCount
        Case 1 'cantilever beam
          result = CalculationsForOneSupport()
        Case 2 'free or fixed support beam
          ' Xor picks the case of exactly one fixed support. Both fixed goes to the next branch,
          ' and neither fixed goes to the simply supported solver.
          If (IsSupportFixed(1)) Xor (IsSupportFixed(2)) Then
            result = CalculationsForIndeterminateBeam()

            'fixed beam
          ElseIf (IsSupportFixed(1)) And (IsSupportFixed(2)) Then
            result = CalculationForBothFixedSupports()
          Else
            result = CalculationsForSimplySupportedBeam()
          End If
      End Select
      Return result
    Catch ex As Exception
      Return False
    End Try
  End Function

  'BeamWeight is calculated by the volume, length of the section and the specific mass of the material
  Public Function GetBeamWeight() As Double
    ' Example: area 0.001 and length 2 scale to 1000 and 2000, giving 2·10^6·10^−9 = 0.002 before
    ' multiplying by SpecificMass. Failure returns −1.
    Try
      Dim SectionArea As Double
      Dim SectionLength As Double
      With frm.Beams
        SectionArea = .Section1.SectionArea * 10 ^ 6
        SectionLength = .Section1.SectionLength * 1000
        Return .SpecificMass * SectionArea * SectionLength * 10 ^ -9
      End With
    Catch ex As Exception
      Return -1
    End Try
  End Function

  Public Function GetDistanceBetweenSupports() As Double
    Try
      ' Returns −1 on failure.
      Return (frm.Beams(2).SupportDistance - frm.Beams(1).SupportDistance) * 1000
    Catch ex As Exception
      Return -1
    End Try
  End Function

  Public Function IsSupportFixed(SupportNumber As Short) As Boolean
    Try
      ' An exception falls through and returns the default False.
      Return frm.Beams(SupportNumber).Fixed
    Catch ex As Exception
    End Try
  End Function

  Public Function GetTotalRadialForce(Plane As Short) As Double
    Try
      Dim k As Short
      Dim LoadCount As Short = frm.Beams.LoadCount
      Dim result As Double = 0

      ' Plane 1 sums XY forces and plane 2 sums XZ forces. Any other plane, or an exception,
      ' returns 0.
      If Plane = 1 Then
        For k = 1 To LoadCount
          result = result + frm.Beams.Loads(k).RadialForce_XYPlane
        Next
      ElseIf Plane = 2 Then
        For k = 1 To LoadCount
          result = result + frm.Beams.Loads(k).RadialForce_XZPlane
        Next
      End If
      Return result
    Catch ex As Exception
    End Try
  End Function

  Public Function GetTotalBendingMoment(Plane As Short) As Double
    Try
      Dim k As Short
      Dim LoadCount As Short = frm.Beams.LoadCount
      Dim result As Double = 0

      If Plane = 1 Then
        For k = 1 To LoadCount
          result = result + frm.Beams.Loads(k).BendingMoment_XYPlane
        Next
      ElseIf Plane = 2 Then
        For k = 1 To LoadCount
          result = result + frm.Beams.Loads(k).BendingMoment_XZPlane
        Next
      End If
      Return result
    Catch ex As Exception
    End Try
  End Function

  ''' <summary>
  ''' Clears support results and load deflections so values from a previous run don't survive in
  ''' fields the chosen solver doesn't write.
  ''' </summary>
  Private Function ClearVariables() As Short
    Dim k As Short
    For k = 1 To frm.Beams.SupportCount
      With frm.Beams(k)
        .Moment_XYPlane = 0
        .Moment_XZPlane = 0
        .Reaction_XYPlane = 0
        .Reaction_XZPlane = 0
        .Rotation_XYPlane = 0
        .Rotation_XZPlane = 0
      End With
    Next
    For k = 1 To frm.Beams.LoadCount
      With frm.Beams.Loads(k)
        .Deflection_XYPlane = 0
        .Deflection_XZPlane = 0
      End With
    Next
  End Function

  'Draws the Graph
  Friend Function DrawGraph(gr As Graphics, GraphValues() As Double, XFactor As Double, YFactor As Double, StartX As Double, StartY As Double) As Boolean
    Dim i As Double
    Dim k As Double
    Dim X1 As Single
    Dim X2 As Single
    Dim Y1 As Single
    Dim Y2 As Single
    Dim GraphPen As New Pen(Color.Blue)
    Try
      GraphPen.Width = 3
      k = 0
      ' N values give N−1 segments joining each point to the next, with k acting as the x step.
      ' Values are subtracted from StartY because screen y grows downward, and with fewer than two
      ' values nothing is drawn.
      For i = 0 To UBound(GraphValues) - 1
        X1 = StartX + (k * XFactor) 'last X-value
        Y1 = StartY - (GraphValues(i) * YFactor) 'funtion value at point (i)
        X2 = StartX + ((k + 1) * XFactor) 'actual X-value
        Y2 = StartY - (GraphValues(i + 1) * YFactor) 'function value point (i+1)
        gr.DrawLine(GraphPen, X1, Y1, X2, Y2)
        k = k + 1
      Next
      Return True
    Catch ex As Exception
      Return False
    Finally
      GraphPen.Dispose()
    End Try
  End Function

End Module
End Namespace
