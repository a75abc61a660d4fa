' Draws the slope curve computed in modRotationDeflection. RotationGraph copies one column of
' RotationGraphValues into a one-dimensional array, and DrawRotationGraph scales it to the
' control's size before handing it to DrawGraph. Errors are shown in a message box instead of
' being passed to the caller.
Namespace Beam
Module modRotationGraph
    Dim frm As New frmBeams
    'This procedure initiates the process of drawing the rotation graph
    Public Sub RotationGraph(ByVal SectionLength As Double, ByVal GraphicsObject As System.Drawing.Graphics, _
                ByVal SectionLengthOnPictureBox As Double, ByVal GraphSelected As Short, _
                ByVal PlaneSelected As Short)
        Dim GraphValues(3) As Double
        Dim Count As Double
        Try
            ' Holds one value per row from 0 to SectionLength. PlaneSelected 1, 2 and 3 select the
            ' XY, XZ and resultant columns; any other value leaves every entry at zero.
            ReDim GraphValues(SectionLength)
            Select Case PlaneSelected
                Case 1
                    For Count = 0 To SectionLength
                        GraphValues(Count) = modRotationDeflection.RotationGraphValues(Count, 1)
                    Next Count

                Case 2
                    For Count = 0 To SectionLength
                        GraphValues(Count) = modRotationDeflection.RotationGraphValues(Count, 2)
                    Next Count

                Case 3
                    For Count = 0 To SectionLength
                        GraphValues(Count) = modRotationDeflection.RotationGraphValues(Count, 3)
                    Next Count

            End Select
            DrawRotationGraph(GraphicsObject, GraphValues, SectionLength, SectionLengthOnPictureBox)
        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
    
    Public Sub DrawRotationGraph(ByVal gr As Graphics, ByVal GraphValues() As Double, _
                ByVal SectionLength As Double, ByVal SectionLengthOnPictureBox As Double)

        Dim Yindex As Single
        Dim Max As Double
        Dim Min As Double
        Dim DistributeY As Double
        Dim DistributeX As Double
        Dim DistributePictureWidth As Double
        Dim Count As Double
        Try
            ' Despite the names, Max ends up holding the smallest value and Min the largest.
            Max = GraphValues(0)
            Min = GraphValues(0)
            For Count = 0 To UBound(GraphValues)
                If Max >= GraphValues(Count) Then
                    Max = GraphValues(Count)
                End If
                If Min <= GraphValues(Count) Then
                    Min = GraphValues(Count)
                End If
            Next Count
            ' Clamping keeps zero inside the range. Values from -2 to 6 give a largest magnitude of 6, so
            ' DistributeY = (ControlHeight - 80) / 12 per unit.
            If Min < 0 Then
                Min = 0
            End If
            If Max > 0 Then
                Max = 0
            End If
            'find out the distribution of the minimum and maximum data.
            If Min = 0 And Max = 0 Then
                DistributeY = ControlHeight - 80
            ElseIf Min + Math.Abs(Max) = 0 Then
                DistributeY = ControlHeight - 80
            Else
                DistributeY = (ControlHeight - 80) / (2 * Math.Max(Min, Math.Abs(Max)))
            End If
            ' A margin of 10% of the control width is left on each side. The SectionLength and
            ' SectionLengthOnPictureBox values passed in are replaced by values recomputed from
            ' the beam and the control width.
            DistributeX = modGlobal.ControlWidth * 0.1

            Yindex = ControlHeight / 2
            SectionLength = frm.Beams.Section1.SectionLength * 1000
            DistributeX = modGlobal.ControlWidth * 0.1

            SectionLengthOnPictureBox = modGlobal.ControlWidth - 2 * DistributeX
            ' Pixels per row. For example, a control 1000 wide leaves 800 for the curve, so a beam
            ' with 2000 rows gets 0.4 per row.
            DistributePictureWidth = SectionLengthOnPictureBox / SectionLength

            ' The zero line is drawn at half the control height.
            DrawGraph(gr, GraphValues, DistributePictureWidth, DistributeY, _
                 DistributeX, ControlHeight / 2)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try
    End Sub
End Module
End Namespace
