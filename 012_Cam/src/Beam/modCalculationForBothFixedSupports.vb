' Computes the reactions and end moments at both supports of a beam whose two supports are both
' fixed, separately for the XY and XZ planes. Positions and loads are read from the beam model
' held by the module's form instance. Each load's point-force and point-moment effects are then
' superposed according to where the load sits relative to the supports. Uniform self-weight is
' added, and the totals are written back into support entries 1 and 2. The public wrapper reports
' success as a Boolean.
Imports PriteRa
Imports SEERModel

Namespace Beam
Module modCalculationForBothFixedSupports
  ''' <summary>
  ''' Shared beam model. Calculate reads supports, loads and section from it and writes its results
  ''' back into it.
  ''' </summary>
  Private frm As New frmBeams

  Public Function CalculationForBothFixedSupports() As Boolean
    Try
      'main calculations
      Return Calculate()
    Catch ex As Exception
      Return False
    End Try
  End Function

  Private Function Calculate() As Boolean
    Try
      Dim i As Short
      Dim j As Short
      Dim LoadCount As Short
      Dim SupportCount As Short
      Dim L As Double
      Dim BeamWeight As Double
      Dim SupportA As Double
      Dim SupportB As Double
      Dim Acm As Double
      Dim LoadLocation As Double
      Dim a1 As Double
      Dim b1 As Double
      Dim deltaI As Double
      Dim deltaII As Double
      Dim deltaIII As Double
      Dim deltaA As Double
      Dim deltaB As Double
      Dim deltaC As Double
      Dim MatrixRI(2, 2) As Double
      Dim MatrixMI(2, 2) As Double
      Dim MatrixRII(2, 2) As Double
      Dim MatrixMII(2, 2) As Double
      Dim MatrixRIII(2, 2) As Double
      Dim MatrixMIII(2, 2) As Double
      Dim Beams As SEERBeams

      Beams = frm.Beams
      LoadCount = Beams.LoadCount
      SupportCount = Beams.SupportCount

      ' Lengths are multiplied by 1000, and each moment term is divided by 1000 again, so lever
      ' arms use the scaled unit while moments come back in the loads' unit.
      L = Beams.Section1.SectionLength * 1000
      SupportA = Beams(1).SupportDistance * 1000
      SupportB = Beams(2).SupportDistance * 1000
      Acm = SupportB - SupportA

      ' Self-weight becomes a uniform load per scaled length unit: mass times 9.81, spread over
      ' the section length.
      BeamWeight = GetBeamWeight() * 9.81 / L

      For i = 0 To 2
        For j = 0 To 2
          MatrixRI(i, j) = 0
          MatrixMI(i, j) = 0
        Next j
      Next i

      For i = 1 To LoadCount
        LoadLocation = frm.Beams.Loads(i).LoadDistance * 1000
        a1 = LoadLocation - SupportA
        b1 = SupportB - LoadLocation

        ' The per-load parts are cleared first, so cells that a branch leaves unset don't keep the
        ' previous load's value.
        For j = 0 To 2
          MatrixRII(j, 1) = 0
          MatrixRIII(j, 1) = 0
          MatrixMII(j, 1) = 0
          MatrixMIII(j, 1) = 0
          MatrixRII(j, 2) = 0
          MatrixRIII(j, 2) = 0
          MatrixMII(j, 2) = 0
          MatrixMIII(j, 2) = 0
        Next j

        'Load is located before First Support
        If LoadLocation < SupportA Then
          ' For a load on the overhang before support A, support A takes the whole force plus a
          ' moment of force times overhang arm, and support B gets nothing. Past support B the
          ' same happens mirrored, with a positive moment sign.
          MatrixRII(1, 1) = frm.Beams.Loads(i).RadialForce_XYPlane
          MatrixRII(1, 2) = frm.Beams.Loads(i).RadialForce_XZPlane

          MatrixMII(1, 1) = -(frm.Beams.Loads(i).RadialForce_XYPlane * (SupportA - LoadLocation) / 1000)
          MatrixMII(1, 2) = -(frm.Beams.Loads(i).RadialForce_XZPlane * (SupportA - LoadLocation) / 1000)

          MatrixMIII(1, 1) = -frm.Beams.Loads(i).BendingMoment_XYPlane
          MatrixMIII(1, 2) = -frm.Beams.Loads(i).BendingMoment_XZPlane

          'Load is located after Second Support
        ElseIf LoadLocation > SupportB Then
          MatrixRII(2, 1) = frm.Beams.Loads(i).RadialForce_XYPlane
          MatrixRII(2, 2) = frm.Beams.Loads(i).RadialForce_XZPlane

          MatrixMIII(2, 1) = -frm.Beams.Loads(i).BendingMoment_XYPlane
          MatrixMIII(2, 2) = -frm.Beams.Loads(i).BendingMoment_XZPlane

          MatrixMII(2, 1) = frm.Beams.Loads(i).RadialForce_XYPlane * (LoadLocation - SupportB) / 1000
          MatrixMII(2, 2) = frm.Beams.Loads(i).RadialForce_XZPlane * (LoadLocation - SupportB) / 1000

          'Load is located between the two Supports
        ElseIf (LoadLocation >= SupportA) And (LoadLocation <= SupportB) Then
          ' This is the fixed-end reaction for a point force between the supports, algebraically
          ' P·b²(3a+b)/Acm³. Example: P=1000, Acm=1000, a1=b1=500 gives 1000·(0.5−0.125+0.125)=500
          ' at each support. If Acm is 0, Double division gives Infinity or NaN rather than an
          ' exception.
          MatrixRII(1, 1) = frm.Beams.Loads(i).RadialForce_XYPlane * ((b1 / Acm) - ((a1 ^ 2) * b1 / Acm ^ 3) + (a1 * (b1 ^ 2) / Acm ^ 3))
          MatrixRII(1, 2) = frm.Beams.Loads(i).RadialForce_XZPlane * ((b1 / Acm) - ((a1 ^ 2) * b1 / Acm ^ 3) + (a1 * (b1 ^ 2) / Acm ^ 3))
          MatrixRII(2, 1) = frm.Beams.Loads(i).RadialForce_XYPlane * ((a1 / Acm) + (a1 ^ 2 * b1 / Acm ^ 3) - (a1 * (b1 ^ 2) / Acm ^ 3))
          MatrixRII(2, 2) = frm.Beams.Loads(i).RadialForce_XZPlane * ((a1 / Acm) + (a1 ^ 2 * b1 / Acm ^ 3) - (a1 * (b1 ^ 2) / Acm ^ 3))

          ' End moments are P·a²·b/Acm² at B and P·a·b²/Acm² at A, with opposite signs. For the
          ' midpoint example each is 1000·500·250000/10^6/1000 = 125.
          MatrixMII(2, 1) = -(frm.Beams.Loads(i).RadialForce_XYPlane * (a1 ^ 2) * b1 / (Acm ^ 2)) / 1000
          MatrixMII(2, 2) = -(frm.Beams.Loads(i).RadialForce_XZPlane * (a1 ^ 2) * b1 / (Acm ^ 2)) / 1000

          MatrixMII(1, 1) = frm.Beams.Loads(i).RadialForce_XYPlane * a1 * (b1 ^ 2) / (Acm ^ 2) / 1000
          MatrixMII(1, 2) = frm.Beams.Loads(i).RadialForce_XZPlane * a1 * (b1 ^ 2) / (Acm ^ 2) / 1000

          ' An applied moment produces an equal and opposite reaction pair, 6·M·a·b/Acm³, where
          ' the 1000 brings M into the scaled length unit.
          MatrixRIII(1, 1) = 6 * (frm.Beams.Loads(i).BendingMoment_XYPlane * 1000 * a1 * b1 / (Acm ^ 3))
          MatrixRIII(1, 2) = 6 * (frm.Beams.Loads(i).BendingMoment_XZPlane * 1000 * a1 * b1 / (Acm ^ 3))

          MatrixRIII(2, 1) = -6 * (frm.Beams.Loads(i).BendingMoment_XYPlane * 1000 * a1 * b1 / (Acm ^ 3))
          MatrixRIII(2, 2) = -6 * (frm.Beams.Loads(i).BendingMoment_XZPlane * 1000 * a1 * b1 / (Acm ^ 3))

          MatrixMIII(1, 1) = frm.Beams.Loads(i).BendingMoment_XYPlane * 1000 * b1 * (2 - (3 * b1 / Acm)) / Acm / 1000
          MatrixMIII(1, 2) = frm.Beams.Loads(i).BendingMoment_XZPlane * 1000 * b1 * (2 - (3 * b1 / Acm)) / Acm / 1000

          MatrixMIII(2, 1) = frm.Beams.Loads(i).BendingMoment_XYPlane * 1000 * a1 * (2 - (3 * a1 / Acm)) / Acm / 1000
          MatrixMIII(2, 2) = frm.Beams.Loads(i).BendingMoment_XZPlane * 1000 * a1 * (2 - (3 * a1 / Acm)) / Acm / 1000

        End If

        ' This load's force and moment parts are added onto the running totals for both supports
        ' and both planes.
        MatrixRI(1, 1) = MatrixRI(1, 1) + (MatrixRIII(1, 1) + MatrixRII(1, 1))
        MatrixRI(1, 2) = MatrixRI(1, 2) + (MatrixRIII(1, 2) + MatrixRII(1, 2))
        MatrixMI(1, 1) = MatrixMI(1, 1) + (MatrixMIII(1, 1) + MatrixMII(1, 1))
        MatrixMI(1, 2) = MatrixMI(1, 2) + (MatrixMIII(1, 2) + MatrixMII(1, 2))
        MatrixRI(2, 1) = MatrixRI(2, 1) + (MatrixRIII(2, 1) + MatrixRII(2, 1))
        MatrixRI(2, 2) = MatrixRI(2, 2) + (MatrixRIII(2, 2) + MatrixRII(2, 2))
        MatrixMI(2, 1) = MatrixMI(2, 1) + (MatrixMIII(2, 1) + MatrixMII(2, 1))
        MatrixMI(2, 2) = MatrixMI(2, 2) + (MatrixMIII(2, 2) + MatrixMII(2, 2))
      Next i

      ' Self-weight is added to the XY plane only. Overhang weight goes wholly to its nearby
      ' support, and span weight is split in half. Overhangs add cantilever moments w·x²/2 and the
      ' span adds fixed-end moments w·Acm²/12, each divided by 1000.
      deltaI = BeamWeight * SupportA
      deltaII = BeamWeight * (L - SupportB)
      deltaIII = BeamWeight * Acm / 2
      deltaA = BeamWeight * SupportA ^ 2 / 2000
      deltaB = BeamWeight * (L - SupportB) ^ 2 / 2000
      deltaC = BeamWeight * Acm ^ 2 / 12000
      MatrixRI(1, 1) = MatrixRI(1, 1) + (deltaI + deltaIII)
      MatrixMI(1, 1) = MatrixMI(1, 1) + (-deltaA + deltaC)
      MatrixRI(2, 1) = MatrixRI(2, 1) + (deltaII + deltaIII)
      MatrixMI(2, 1) = MatrixMI(2, 1) + (deltaB + -deltaC)
      With frm.Beams
        ' These assignments overwrite whatever support entries 1 and 2 held on the same model
        ' object read at the start.
        frm.Beams(1).Moment_XYPlane = MatrixMI(1, 1)
        frm.Beams(1).Moment_XZPlane = MatrixMI(1, 2)
        frm.Beams(1).Reaction_XYPlane = MatrixRI(1, 1)
        frm.Beams(1).Reaction_XZPlane = MatrixRI(1, 2)

        frm.Beams(2).Moment_XYPlane = MatrixMI(2, 1)
        frm.Beams(2).Moment_XZPlane = MatrixMI(2, 2)
        frm.Beams(2).Reaction_XYPlane = MatrixRI(2, 1)
        frm.Beams(2).Reaction_XZPlane = MatrixRI(2, 2)
      End With

      Return True
    Catch ex As Exception
      Return False
    End Try
  End Function
End Module
End Namespace
