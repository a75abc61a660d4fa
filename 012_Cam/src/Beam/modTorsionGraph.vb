' Computes and draws the torsional stress along the beam in the same way as the tension graph.
' TorsionGraph samples GetTorsionValues once per unit of section length into TorsionGraphValues,
' then DrawTorsionGraph scales the samples around a zero line and passes them to DrawGraph.
' Torques and the section modulus are read from this module's own frmBeams instance, and
' exceptions are swallowed throughout.
Option Explicit On

Namespace Beam
Module modTorsionGraph

    Public TorsionGraphValues() As Double
    Private NumberOfShaftDivisions As Double
    Private IncrementXBy As Double
    Private frm As New Beam.frmBeams

    Public Sub TorsionGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, ByVal SectionLengthOnPictureBox As Double)
        Try
            ' A step of exactly 1 gives one sample per unit of length, at indices 0 to
            ' SectionLength.
            NumberOfShaftDivisions = SectionLength
            IncrementXBy = SectionLength / NumberOfShaftDivisions
            ReDim TorsionGraphValues(CInt(NumberOfShaftDivisions))
            Dim i As Double
            Dim X_Torsion As Double
            X_Torsion = 0
            For i = 0 To SectionLength Step IncrementXBy
                TorsionGraphValues(CInt(X_Torsion)) = GetTorsionValues(i)
                X_Torsion += 1
            Next i
            DrawTorsionGraph(GraphicsObject, TorsionGraphValues, SectionLength, SectionLengthOnPictureBox)
        Catch ex As Exception
        End Try
    End Sub

    Public Function GetTorsionValues(ByVal X_Torsion As Double) As Double
        Try
            Dim nLoadCounter As Integer
            Dim nLoadCount As Integer
            Dim dCumTotalTorque As Double
            Dim dSectionModulus As Double

            nLoadCount = frm.Beams.LoadCount
            nLoadCounter = 1
            dCumTotalTorque = 0

            ' Load 1 counts only once X is strictly past it, and later loads count once X reaches
            ' them. Example: torque 20 at 0.2 and -5 at 0.7 give 20 at X 500 and 15 at X 800.
            If X_Torsion <= frm.Beams.Loads(CShort(nLoadCounter)).LoadDistance * 1000 Then
                dCumTotalTorque = 0
            Else
                dCumTotalTorque = dCumTotalTorque + frm.Beams.Loads(CShort(nLoadCounter)).Torque
                For nLoadCounter = nLoadCounter + 1 To nLoadCount
                    If X_Torsion >= frm.Beams.Loads(CShort(nLoadCounter)).LoadDistance * 1000 Then
                        dCumTotalTorque = dCumTotalTorque + frm.Beams.Loads(CShort(nLoadCounter)).Torque
                    End If
                Next nLoadCounter
            End If
            dSectionModulus = frm.Beams.Section1.TorsionalSectionalModulus
            ' The cumulative torque is multiplied by 1000 and divided by the torsional section
            ' modulus. With a modulus of 4000, the example gives 5 and 3.75. On an exception the
            ' function returns 0 without any message.
            GetTorsionValues = ((dCumTotalTorque) * 1000) / dSectionModulus
        Catch ex As Exception
        End Try
    End Function

    Public Sub DrawTorsionGraph(ByVal GraphicsObject As System.Drawing.Graphics, _
                                  ByVal GraphValues() As Double, _
                                  ByVal SectionLength As Double, _
                                  ByVal SectionLengthOnPictureBox As Double)
        Try
            Dim Counter As Double
            Dim Min, Max As Double
            Dim Scale_Y As Double
            Dim Scale_X As Double = modGlobal.ControlWidth * 0.1
            Dim YBase As Single = modGlobal.ControlHeight / 2

            Dim XScaleRatio As Double = SectionLengthOnPictureBox / SectionLength
            Min = GraphValues(0)
            Max = GraphValues(0)
            For Counter = 0 To UBound(GraphValues)
                If Min >= GraphValues(CInt(Counter)) Then Min = GraphValues(CInt(Counter))
                If Max <= GraphValues(CInt(Counter)) Then Max = GraphValues(CInt(Counter))
            Next Counter

            ' The range is forced to include zero, and an all-zero graph falls back to a scale of
            ' the control height minus 80.
            If Max < 0 Then Max = 0
            If Min > 0 Then Min = 0

            If Max = 0 And Min = 0 Then
                Scale_Y = modGlobal.ControlHeight - 80
            Else
                If (Max + Math.Abs(Min)) = 0 Then
                    Scale_Y = modGlobal.ControlHeight - 80
                Else
                    Scale_Y = (modGlobal.ControlHeight - 80) / (2 * Math.Max(Max, Math.Abs(Min)))
                End If
            End If
            DrawGraph(GraphicsObject, GraphValues, XScaleRatio, Scale_Y, Scale_X, modGlobal.ControlHeight / 2)
        Catch ex As Exception

        End Try
    End Sub

End Module
End Namespace
