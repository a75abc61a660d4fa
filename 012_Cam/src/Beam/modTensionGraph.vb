' Computes and draws the axial stress along the beam. TensionGraph samples GetTensionValues once
' per unit of section length into the public TensionGraphValues array, then passes the array to
' DrawTensionGraph, which scales it around a zero line and hands it to DrawGraph. Each sample
' reads the supports, loads and section area through this module's own frmBeams instance, so the
' model there must be filled in before drawing. Exceptions in sampling or drawing are swallowed,
' and the graph is then left undrawn.
Option Explicit On

Namespace Beam
Module modTensionGraph

    Public TensionGraphValues() As Double
    Private NumberOfShaftDivisions As Double
    Private IncrementXBy As Double
    ''' <summary>
    ''' Created on the module's first use and shared by every call in this module.
    ''' </summary>
    Private frm As New Beam.frmBeams

    Public Sub TensionGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, ByVal SectionLengthOnPictureBox As Double)
        Try
            ' Setting the division count equal to the length makes the step exactly 1, so
            ' positions run 0, 1, ..., SectionLength. Example: a length of 1000 fills indices 0 to
            ' 1000 with 1001 samples.
            NumberOfShaftDivisions = SectionLength
            IncrementXBy = SectionLength / NumberOfShaftDivisions
            ReDim TensionGraphValues(CInt(NumberOfShaftDivisions))
            Dim i As Double
            Dim X_Tension As Double
            X_Tension = 0
            For i = 0 To SectionLength Step IncrementXBy
                TensionGraphValues(CInt(X_Tension)) = GetTensionValues(i)
                X_Tension += 1
            Next i
            DrawTensionGraph(GraphicsObject, TensionGraphValues, SectionLength, SectionLengthOnPictureBox)
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetTensionValues(ByVal X_Tension As Double) As Double
        Try
            Dim nSupportCounter As Short
            Dim nLoadCounter As Short
            Dim nSupportCount As Short
            Dim nLoadCount As Short
            Dim dSectionArea As Double
            Dim TotalAxialForce As Double
            Dim dSupportReaction() As Double
            Dim dCumSupportReaction As Double
            Dim dCumLoads As Double

            nSupportCount = frm.Beams.SupportCount
            nLoadCount = frm.Beams.LoadCount

            ' Sized to the support count so reactions line up with support indices 1 to count;
            ' index 0 stays unused.
            ReDim dSupportReaction(nSupportCount)
            TotalAxialForce = CalculateTotalAxialForce()

            ' With two supports that are both fixed, support 1 takes the whole axial force. With
            ' two supports otherwise, each axially rigid support gets the full total. With any
            ' other count, support 1 takes it.
            If nSupportCount = 2 Then
                If (IsSupportFixed(1) And IsSupportFixed(2)) Then
                    dSupportReaction(1) = TotalAxialForce
                Else
                    For nSupportCounter = 1 To nSupportCount
                        If frm.Beams.Supports(nSupportCounter).AxiallyRigid Then
                            dSupportReaction(nSupportCounter) = TotalAxialForce
                        End If
                    Next
                End If
            Else
                dSupportReaction(1) = TotalAxialForce
            End If

            'Calculate the Support Reaction Components
            nSupportCounter = 1
            dCumSupportReaction = 0
            ' Positions are compared with stored distances times 1000. Support 1 counts only once
            ' X is strictly past it, and later supports count once X reaches them. If X is not
            ' past support 1, the sum stays 0, which matches supports sorted by distance.
            If X_Tension <= frm.Beams.Supports(nSupportCounter).SupportDistance * 1000 Then
                dCumSupportReaction = 0
            Else
                dCumSupportReaction += dSupportReaction(nSupportCounter)   'for the 1st support
                For nSupportCounter = nSupportCounter + 1 To nSupportCount
                    If X_Tension >= frm.Beams.Supports(nSupportCounter).SupportDistance * 1000 Then
                        dCumSupportReaction += dSupportReaction(nSupportCounter)
                    End If
                Next
            End If
            'For Loads
            nLoadCounter = 1
            dCumLoads = 0
            ' Loads are accumulated by the same rule as the reactions.
            If X_Tension <= frm.Beams.Loads(nLoadCounter).LoadDistance * 1000 Then
                dCumLoads = 0
            Else
                dCumLoads += frm.Beams.Loads(nLoadCounter).AxialForce    'for the 1st load
                For nLoadCounter = nLoadCounter + 1 To nLoadCount
                    If X_Tension >= frm.Beams.Loads(nLoadCounter).LoadDistance * 1000 Then
                        dCumLoads += frm.Beams.Loads(nLoadCounter).AxialForce
                    End If
                Next
            End If
            dSectionArea = frm.Beams.Section1.SectionArea * 10 ^ 6

            ' Example: support 1 at 0 is rigid, one load of 1000 sits at 0.5, and the scaled area
            ' is 100. At X 300 the result is (-1000 + 0) / 100 = -10; at X 600 the load is counted
            ' and the stress is 0.
            GetTensionValues = (-dCumSupportReaction + dCumLoads) / dSectionArea

        Catch Excep As Exception
            ' The error is shown, and the function returns 0 for this sample.
            MsgBox(Excep.Message)
        End Try
    End Function

    Public Sub DrawTensionGraph(ByVal GraphicsObject As System.Drawing.Graphics, _
                                  ByVal GraphValues() As Double, _
                                  ByVal SectionLength As Double, _
                                  ByVal SectionLengthOnPictureBox As Double)
        Try
            Dim Counter As Double
            Dim Min, Max As Double
            Dim Scale_Y As Double
            Dim Scale_X As Double = modGlobal.ControlWidth * 0.1
            Dim YBase As Single = modGlobal.ControlHeight / 2

            ' Drawing width per unit of section length, used to place each sample along the x
            ' axis.
            Dim XScaleRatio As Double = SectionLengthOnPictureBox / SectionLength
            Min = GraphValues(0)
            Max = GraphValues(0)
            For Counter = 0 To UBound(GraphValues)
                If Min >= GraphValues(CInt(Counter)) Then Min = GraphValues(CInt(Counter))
                If Max <= GraphValues(CInt(Counter)) Then Max = GraphValues(CInt(Counter))
            Next Counter

            ' The range is widened to include zero so that the mid-height zero line stays inside
            ' it.
            If Max < 0 Then Max = 0
            If Min > 0 Then Min = 0

            ' When every sample is 0, a fixed scale of the control height minus 80 is used instead
            ' of dividing by zero.
            If Max = 0 And Min = 0 Then
                Scale_Y = modGlobal.ControlHeight - 80
            Else
                If (Max + Math.Abs(Min)) = 0 Then
                    Scale_Y = modGlobal.ControlHeight - 80
                Else
                    ' Zero sits at mid-height, so the larger extreme fills half the usable height.
                    ' Example: height 480, max 2 and min -1.67 give 400 / 4, 100 pixels per unit.
                    Scale_Y = (modGlobal.ControlHeight - 80) / (2 * Math.Max(Max, Math.Abs(Min)))
                End If
            End If
            DrawGraph(GraphicsObject, GraphValues, XScaleRatio, Scale_Y, Scale_X, modGlobal.ControlHeight / 2)
        Catch ex As Exception

        End Try
    End Sub

    Private Function CalculateTotalAxialForce() As Double
        Dim nLoadCounter As Short
        Dim nLoadCount As Short
        Dim dTotalAxialForce As Double
        Dim dLoadAxialForce As Double

        nLoadCount = frm.Beams.LoadCount

        'Calculate TotalAxialForce - begins

        dTotalAxialForce = 0
        ' Sums the axial force of loads 1 to count, counting loads of either sign together.
        For nLoadCounter = 1 To nLoadCount
            dLoadAxialForce = frm.Beams.Loads(nLoadCounter).AxialForce
            dTotalAxialForce = dTotalAxialForce + dLoadAxialForce
        Next nLoadCounter
        CalculateTotalAxialForce = dTotalAxialForce

        'Calculate TotalAxialForce - ends

    End Function

End Module
End Namespace
