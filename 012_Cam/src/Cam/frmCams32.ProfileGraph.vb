' Renders the cam profile chart for the form by drawing into off-screen graphics surfaces
' (objGraphicsGraphDisplay for curves, objGraphicsTestLabels for labels) and then copying both
' bitmaps onto their picture boxes. DrawProfileGraph reads shared form state: the point arrays,
' LastX, Seg1_LastPoint, Seg2_LastPoint and Cam(1..3). These must be filled before it is called.
' Order matters: clearing comes first, then axes, the curves chosen by check boxes, segment
' boundary lines with labels, and finally the on-screen copy.
Option Strict Off
Option Explicit On

Imports PriteRa
Imports SEERCommonClasses
Imports SEERModel


Namespace Cam
Partial Friend Class frmCams32
    Inherits System.Windows.Forms.Form

    Public Sub DrawProfileGraph()
        Dim ArrayItem As Integer
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Red)
        Dim redBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Green)
        Dim stringFormat As New System.Drawing.StringFormat()


        ' Pen width scales with the drawing width, so a ScaleWidth_GraphDisplay of 1000 gives a
        ' width of 1 unit.
        generalPen.Width = ScaleWidth_GraphDisplay * 0.001
        Try

            stringFormat.FormatFlags = System.Drawing.StringFormatFlags.DirectionRightToLeft

            ''*************************
            ''start of background design  This must go first or it will cover everything up
            ''*************************
            objGraphicsGraphDisplay.Clear(System.Drawing.Color.White)  'clear background
            ' Both surfaces are wiped each call, so nothing from a previous drawing survives.
            objGraphicsTestLabels.Clear(System.Drawing.Color.White)

            ''*************************
            ''drawing the x- and y-axis
            ''*************************
            generalPen.Color = System.Drawing.Color.Black
            objGraphicsGraphDisplay.DrawLine(generalPen, 0, 0, ScaleWidth_GraphDisplay, 0)
            ' The vertical axis runs from -ScaleHeight_GraphDisplay to +ScaleHeight_GraphDisplay,
            ' which covers values both above and below the horizontal axis.
            objGraphicsGraphDisplay.DrawLine(generalPen, 0, -ScaleHeight_GraphDisplay, 0, ScaleHeight_GraphDisplay)

            generalPen.DashStyle = Drawing2D.DashStyle.Solid

            ''*************************
            ''Drawing the 4 curves of EXTERNAL CAM
            ''*************************

            ''Displacement
            generalPen.Color = System.Drawing.Color.Blue
            ' Only a fully checked box (CheckState 1) draws a curve. An indeterminate state (2) is
            ' treated like unchecked.
            If chkDisplacement.CheckState = 1 Then
                ' Each pass joins point i to point i+1, so every array needs at least LastX+1
                ' entries. If LastX is 0, nothing is drawn. Y values are negated so that larger
                ' values plot upward on a surface whose Y grows downward.
                For ArrayItem = 0 To (LastX - 1)
                    objGraphicsGraphDisplay.DrawLine(generalPen, ArrayDisplacement(ArrayItem).X_Coordinate, -ArrayDisplacement(ArrayItem).Y_Coordinate, ArrayDisplacement(ArrayItem + 1).X_Coordinate, -ArrayDisplacement(ArrayItem + 1).Y_Coordinate)
                Next
            End If

            '' acceleration curve
            generalPen.Color = System.Drawing.Color.Chocolate
            If chkAcceleration.CheckState = 1 Then
                For ArrayItem = 0 To (LastX - 1)
                    objGraphicsGraphDisplay.DrawLine(generalPen, ArrayAcceleration(ArrayItem).X_Coordinate, -ArrayAcceleration(ArrayItem).Y_Coordinate, ArrayAcceleration(ArrayItem + 1).X_Coordinate, -ArrayAcceleration(ArrayItem + 1).Y_Coordinate)
                Next
            End If

            ' velocity curve
            generalPen.Color = System.Drawing.Color.Magenta
            If chkVelocity.CheckState = 1 Then
                For ArrayItem = 0 To (LastX - 1)
                    objGraphicsGraphDisplay.DrawLine(generalPen, ArrayVelocity(ArrayItem).X_Coordinate, -ArrayVelocity(ArrayItem).Y_Coordinate, ArrayVelocity(ArrayItem + 1).X_Coordinate, -ArrayVelocity(ArrayItem + 1).Y_Coordinate)
                Next
            End If

            ' jerk curve
            generalPen.Color = System.Drawing.Color.Green
            If chkJerk.CheckState = 1 Then
                For ArrayItem = 0 To (LastX - 1)
                    objGraphicsGraphDisplay.DrawLine(generalPen, ArrayJerk(ArrayItem).X_Coordinate, -ArrayJerk(ArrayItem).Y_Coordinate, ArrayJerk(ArrayItem + 1).X_Coordinate, -ArrayJerk(ArrayItem + 1).Y_Coordinate)
                Next
            End If
            ''*************************
            ''Draw The Black Line and Segment Angles
            ''*************************
            generalPen.Color = System.Drawing.Color.Black
            generalPen.DashStyle = Drawing2D.DashStyle.Solid

            '1st Segment Angle
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, "0", 0, 0)
            ' The vertical boundary for segment 1 is placed at the X of its last displacement
            ' point and spans the full height.
            objGraphicsGraphDisplay.DrawLine(generalPen, ArrayDisplacement(Seg1_LastPoint).X_Coordinate, -ScaleHeight_GraphDisplay, ArrayDisplacement(Seg1_LastPoint).X_Coordinate, ScaleHeight_GraphDisplay)
            ' EndingAngle is in radians and is converted to whole degrees for the label. For
            ' example, π/2 becomes 90. Math.Round rounds halves to even, so 90.5 gives 90.
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, CStr(System.Math.Round(Cam(1).EndingAngle * (180 / System.Math.PI))), ArrayDisplacement(Seg1_LastPoint).X_Coordinate, 0)
            ' The segment number sits halfway across segment 1. A boundary at X 120 puts the "1"
            ' at 60.
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, "1", CInt(ArrayDisplacement(Seg1_LastPoint).X_Coordinate / 2), 0)

            '2nd Segment Angle
            objGraphicsGraphDisplay.DrawLine(generalPen, ArrayDisplacement(Seg2_LastPoint).X_Coordinate, -ScaleHeight_GraphDisplay, ArrayDisplacement(Seg2_LastPoint).X_Coordinate, ScaleHeight_GraphDisplay)
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, CStr(System.Math.Round(Cam(2).EndingAngle * (180 / System.Math.PI))), ArrayDisplacement(Seg2_LastPoint).X_Coordinate, 0)
            ' The label is centred between the two boundaries. With boundaries at 120 and 300, it
            ' goes at 120 + 180/2 = 210.
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, "2", CInt(ArrayDisplacement(Seg1_LastPoint).X_Coordinate + (ArrayDisplacement(Seg2_LastPoint).X_Coordinate - ArrayDisplacement(Seg1_LastPoint).X_Coordinate) / 2), 0)

            '3rd Segment Angle
            objGraphicsGraphDisplay.DrawLine(generalPen, ArrayDisplacement(LastX).X_Coordinate, -ScaleHeight_GraphDisplay, ArrayDisplacement(LastX).X_Coordinate, ScaleHeight_GraphDisplay)
            ' Segment 3 ends at the last plotted point, LastX, so its boundary closes the chart.
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, CStr(System.Math.Round(Cam(3).EndingAngle * (180 / System.Math.PI))), ArrayDisplacement(LastX).X_Coordinate, 0)
            MeasureStringSizeFFormatInts(objGraphicsTestLabels, "3", CInt(ArrayDisplacement(Seg2_LastPoint).X_Coordinate + (ArrayDisplacement(LastX).X_Coordinate - ArrayDisplacement(Seg2_LastPoint).X_Coordinate) / 2), 0)

            ' Transfers image created above to the visible control.

            Using displayGraphics As System.Drawing.Graphics = picGraphDisplay.CreateGraphics()
                ' Output drawn through CreateGraphics is not kept by the control, so a later
                ' repaint can erase it until this method runs again.
                displayGraphics.DrawImage(objBitmapGraphDisplay, 0, 0)
            End Using
            testPBox.BackColor = Color.Transparent
            Using labelGraphics As System.Drawing.Graphics = testPBox.CreateGraphics()
                ' The label bitmap is copied over testPBox after its back colour is set to
                ' transparent.
                labelGraphics.DrawImage(objBitmapTestLabels, 0, 0)
            End Using

        Catch ex As System.Exception
            ' Any failure is shown to the user and drawing stops, which can leave the graph partly
            ' drawn.
            MsgBox(ex.Message)
        Finally
            ' The pen, brush and format created in this method are disposed whether or not drawing
            ' succeeded. The shared generalPen is left alone.
            myPen.Dispose()
            redBrush.Dispose()
            stringFormat.Dispose()
        End Try
    End Sub


End Class
End Namespace
