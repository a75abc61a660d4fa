' Turns the shaft model into one delimited text record, draws small X/Y/Z axis triads on the shaft
' picture and on the results graph, and runs the shaft calculation from input checks to result
' display. concat_Data reads mShaft and the form's material and selection values and returns a
' single string. Calculations checks its inputs in a fixed order and runs the solver only when
' there are exactly two supports. It then uses the active Solid Edge document to format the
' distance and force shown for the mid-span point. Both axis routines store the picture size in
' form fields before drawing, and they place the axis letter labels from the same coordinates as
' the lines.
Option Strict Off
Option Explicit On

Imports System.Windows.Forms.Form
Imports SEERCommon
Imports System.Math

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

    'for error stings

    'Selected Section

    Private Function concat_Data() As Object

        ' Builds the record as "SEERSH" plus stdChoosen, followed by every value prefixed with the
        ' "#ER#" marker. Each value is turned to text with CStr and passed through the
        ' regional-settings converter before it is appended.
        Dim shaftName As String, pvtstrAddString As String
        Dim i As Short
        Dim concatenated As Object

        Dim clsLocalRegionalSettings As New SEERReginalSetttingsClass("DTSEERV19")

        shaftName = "SEERSH" & CStr(stdChoosen)

        pvtstrAddString = "#ER#"

        concatenated = shaftName

        ' The three counts come first because section records vary in length by type, so the
        ' string can only be split back by walking it in this same order. For example, one simple
        ' section, two supports and one load give 3 + 4 + 2×3 + 8 + 9 = 30 fields after the name.
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Count))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.SupportCount))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.LoadCount))

        ' Sections are read from index 1 to Count. Each one writes type, diameter, length and
        ' feature side, then extra fields chosen by its type.
        For i = 1 To mShaft.Count
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).SectionType))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).Diameter))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).Length))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).FeatureSide))


            Select Case mShaft.getSection(i).SectionType

                ' A simple section adds nothing beyond the four common fields. Any type not listed
                ' in this Select also adds only those four.
                Case ShaftsSections.SectionTypes.shaftSimple

                ' Ring groove and keyway sections each add four fields, the locknut groove adds
                ' six and the cone adds one, always in the order written here.
                Case ShaftsSections.SectionTypes.shaftRingGroove
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).LengthN))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).GrooveWidth))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).GrooveDiameter))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).ActiveLength))

                Case ShaftsSections.SectionTypes.shaftKeyway
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).KeywayWidth))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).KeywayDepth))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).KeywayLength))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).DistanceFromEdge))

                Case ShaftsSections.SectionTypes.shaftLocknutGroove
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).GrooveWidth))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).GrooveDepth))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).ActiveGrooveLength))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).Radius))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).ActiveLength))
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).ThreadLength))

                Case ShaftsSections.SectionTypes.shaftcone
                    concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.getSection(i).SecondConeDiameter))

            End Select

        Next

        ' Each support adds exactly three fields, in element, distance, axial-rigidity order.
        For i = 1 To mShaft.SupportCount
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Supports(i).ElementNumber))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Supports(i).SupportDistance))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Supports(i).AxiallyRigid))
        Next

        ' Each load adds eight fields: element, distance, then the two radial forces, the two
        ' bending moments, the axial force and the torque.
        For i = 1 To mShaft.LoadCount
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).ElementNumber))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).loadDistance))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).RadialForce_XYPlane))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).RadialForce_XZPlane))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).BendingMoment_XYPlane))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).BendingMoment_XZPlane))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).AxialForce))
            concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.Loads(i).Torque))
        Next

        ' Nine trailing values close the record: the material index and constants, the four
        ' load/support selection indexes, and the selected section index. This means the record
        ' also carries the current selection.
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(MaterialIndex))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(ModOfElas))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(ModOfRigidity))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(Rho))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.SelectedLoadIndex))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.LoadElementIndex))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.SelectedSupportIndex))
        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(mShaft.SupportElementIndex))

        concatenated = concatenated & pvtstrAddString & clsLocalRegionalSettings.Convert_LocalisedDecimalNumToDecimalNum(CStr(Section_SelectedIndex))

        ' The result is a String held in an Object, because concatenated is declared As Object.
        concat_Data = concatenated

    End Function

    ''' <summary>
    ''' Thin wrapper that passes this form as owner to SEERHelp.ShowHtmlHelp, with the help file and
    ''' topic names unchanged.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)

        '==========================================================
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
        '==========================================================

    End Sub

    ''' <summary>
    ''' Draws three short axis lines from one origin near the bottom-left of picShaft onto the
    ''' supplied Graphics, then places lblX, lblY and lblZ beside their tips. All coordinates are
    ''' fractions of picShaft's current size, so the triad scales with the control.
    ''' </summary>
    Public Sub ShowAxis_Shaft(ByVal tempGraphicsObject As Graphics)

        Dim objPen As New Pen(Color.Black)

        ' The Catch is empty, so any exception is swallowed and the remaining lines and labels are
        ' skipped. The pen is still disposed in Finally.
        Try

            ' The scale fields are set equal to picShaft's size, so the ratios picShaft.Width /
            ' ScaleWidth_ShaftDrawing used for the labels are 1. Label positions therefore equal
            ' the line coordinates in pixels.
            ScaleWidth_ShaftDrawing = picShaft.Width
            ScaleHeight_ShaftDrawing = picShaft.Height

            Dim x1 As Double
            Dim x_1 As Single
            Dim y_1 As Single
            Dim x_2 As Single
            Dim y_2 As Single
            Dim y1 As Double
            Dim x2 As Double
            Dim y2 As Double

            'y-axis
            x1 = ScaleWidth_ShaftDrawing * 0.02
            y1 = ScaleHeight_ShaftDrawing * 0.1
            x2 = ScaleWidth_ShaftDrawing * 0.02
            y2 = ScaleHeight_ShaftDrawing * 0.15

            x_1 = x1
            ' Y is measured down from the top, so the origin sits 10% of the height above the
            ' bottom. For a 500×200 picture the origin is (10, 180).
            y_1 = ScaleHeight_ShaftDrawing - y1
            x_2 = x2
            y_2 = ScaleHeight_ShaftDrawing / 2 + y2

            tempGraphicsObject.DrawLine(objPen, x_1, y_1, x_2, y_2)


            ' lblY sits at twice the tip's x, so 20, with its top at 130.
            lblY.Left = 2 * x_2 * (picShaft.Width / ScaleWidth_ShaftDrawing)
            lblY.Top = (y_2) * (picShaft.Height / ScaleHeight_ShaftDrawing)

            'z-xis
            x1 = ScaleWidth_ShaftDrawing * 0.02
            y1 = ScaleHeight_ShaftDrawing * 0.1
            x2 = ScaleWidth_ShaftDrawing * 0.06
            y2 = ScaleHeight_ShaftDrawing * 0.225

            x_1 = x1
            y_1 = ScaleHeight_ShaftDrawing - y1
            x_2 = x2
            ' The Z tip for 500×200 is (30, 145), so this line runs diagonally up and to the right
            ' from the origin.
            y_2 = ScaleHeight_ShaftDrawing / 2 + y2

            tempGraphicsObject.DrawLine(objPen, x_1, y_1, x_2, y_2)


            ' lblZ's Left is 30 + 15 = 45. Assigning a Double to the integer Left rounds the
            ' value.
            lblZ.Left = (x_2 + x2 / 2) * (picShaft.Width / ScaleWidth_ShaftDrawing)
            lblZ.Top = (y_2) * (picShaft.Height / ScaleHeight_ShaftDrawing)

            'x-axis
            x1 = ScaleWidth_ShaftDrawing * 0.02
            y1 = ScaleHeight_ShaftDrawing * 0.1
            x2 = ScaleWidth_ShaftDrawing * 0.075
            y2 = ScaleHeight_ShaftDrawing * 0.1

            x_1 = x1
            y_1 = ScaleHeight_ShaftDrawing - y1
            x_2 = x2
            ' The X axis stays level with the origin; its tip is (37.5, 180) for 500×200.
            y_2 = ScaleHeight_ShaftDrawing - y2

            tempGraphicsObject.DrawLine(objPen, x_1, y_1, x_2, y_2)


            ' lblX's Left is 37.5 + 18.75 = 56.25, which becomes 56.
            lblX.Left = (x_2 + x2 / 2) * (picShaft.Width / ScaleWidth_ShaftDrawing)
            lblX.Top = (y_2) * (picShaft.Height / ScaleHeight_ShaftDrawing)

            Dim cFont As Font

            ' Labels use a font one point smaller than Font_Size, so 9 becomes 8. Sizes at or
            ' below 1 use 1 point, because Font rejects a size of zero or less.
            If Font_Size > 1.0F Then
                cFont = New Font(Font_Name, Font_Size - 1.0F)
            Else
                cFont = New Font(Font_Name, 1.0F)
            End If

            lblX.Font = cFont
            lblY.Font = cFont
            lblZ.Font = cFont

        Catch ex As Exception
        Finally
            objPen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' Draws the same kind of triad in gray on objGraphics_GraphDrawing, sized from pictCalRes, and
    ''' positions lblXX, lblYY and lblZZ. It has no parameter, so that Graphics must already exist
    ''' when Calculations calls this.
    ''' </summary>
    Public Sub ShowAxis_Graphs()

        Dim objPen As New Pen(Color.Gray)

        Try
            'Draw the axis for the drawing of influence and force
            ScaleWidth_GraphDrawing = pictCalRes.Width
            ScaleHeight_GraphDrawing = pictCalRes.Height

            Dim x1 As Double
            Dim x_1 As Single
            Dim y_1 As Single
            Dim x_2 As Single
            Dim y_2 As Single
            Dim y1 As Double
            Dim x2 As Double
            Dim y2 As Double

            'y-axis
            x1 = ScaleWidth_GraphDrawing * 0.01
            y1 = ScaleHeight_GraphDrawing * 0.1
            x2 = ScaleWidth_GraphDrawing * 0.01
            y2 = ScaleHeight_GraphDrawing * 0.1

            x_1 = x1
            y_1 = ScaleHeight_GraphDrawing - y1
            x_2 = x2
            ' The Y tip is at 60% of the height, (4, 180), so the line is 90 px tall.
            y_2 = ScaleHeight_GraphDrawing / 2 + y2

            objGraphics_GraphDrawing.DrawLine(objPen, x_1, y_1, x_2, y_2)

            ' lblYY's Left is 4 + 4 = 8. Its top is 180 − 7.5 = 172.5, which rounds to 172.
            lblYY.Left = (x_2 + x2) * (pictCalRes.Width / ScaleWidth_GraphDrawing)
            lblYY.Top = (y_2 - y2 / 4) * (pictCalRes.Height / ScaleHeight_GraphDrawing)

            'z-xis
            x1 = ScaleWidth_GraphDrawing * 0.01
            y1 = ScaleHeight_GraphDrawing * 0.1
            x2 = ScaleWidth_GraphDrawing * 0.04
            y2 = ScaleHeight_GraphDrawing * 0.25

            x_1 = x1
            y_1 = ScaleHeight_GraphDrawing - y1
            x_2 = x2
            ' The Z tip is (16, 225). lblZZ's Left is 1.5 × 16 = 24 and its top is 225 − 18.75 =
            ' 206.25.
            y_2 = ScaleHeight_GraphDrawing / 2 + y2

            objGraphics_GraphDrawing.DrawLine(objPen, x_1, y_1, x_2, y_2)

            lblZZ.Left = (1.5 * x_2) * (pictCalRes.Width / ScaleWidth_GraphDrawing)
            lblZZ.Top = (y_2 - y2 / 4) * (pictCalRes.Height / ScaleHeight_GraphDrawing)

            'x-axis
            x1 = ScaleWidth_GraphDrawing * 0.01
            y1 = ScaleHeight_GraphDrawing * 0.1
            x2 = ScaleWidth_GraphDrawing * 0.07
            y2 = ScaleHeight_GraphDrawing * 0.1

            x_1 = x1
            y_1 = ScaleHeight_GraphDrawing - y1
            x_2 = x2
            ' The X tip is (28, 270), and lblXX is placed exactly at that tip.
            y_2 = ScaleHeight_GraphDrawing - y2

            objGraphics_GraphDrawing.DrawLine(objPen, x_1, y_1, x_2, y_2)

            lblXX.Left = x_2 * (pictCalRes.Width / ScaleWidth_GraphDrawing)
            lblXX.Top = y_2 * (pictCalRes.Height / ScaleHeight_GraphDrawing)

            ' The scale fields are reset to zero only when drawing finished without an exception.
            ' Anything reading them afterwards sees 0 until they are set again.
            ScaleWidth_GraphDrawing = 0
            ScaleHeight_GraphDrawing = 0

        Catch ex As Exception
        Finally
            objPen.Dispose()
        End Try

    End Sub

    ''' <summary>
    ''' The order is fixed: torque check, support distances, support check, output clearing, then
    ''' the solver. Either failed check selects TabPage1 and shows its message instead. A support
    ''' count other than 2 that passes the checks skips the solver but still reaches the tab switch
    ''' and displayResults.
    ''' </summary>
    Private Sub Calculations(Optional ByVal ChangeTab As Boolean = True)

        Try


            Dim objLinePen As New Pen(Color.Gray)

            ' The wait cursor is set back to Default on the normal path and in the Catch.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor

            If mShaft.CheckTorque() > 0 Then

                ' Support distances from the first element are computed before CheckSupports on
                ' every pass that clears the torque check.
                calculateSupportDistanceFromFirstElement()

                If (CheckSupports() > 0) Then

                    clearOutputData()

                    Dim objIAppXLS As SolidEdge.Framework.Interop.Application
                    Dim objIDocXLS As SolidEdge.Framework.Interop.SolidEdgeDocument

                    Select Case mShaft.SupportCount

                        ' Only exactly two supports run calculationForTwoSupports and the graph
                        ' and value display that follow.
                        Case 2

                            calculationForTwoSupports()

                            ' The moment, rotation and deflection graph is drawn only after the
                            ' two-support results exist.
                            MomentRotationDeflectionGraph()

                            ' This attaches to a running Solid Edge instance. If the call fails,
                            ' the rest of the method is skipped and the error is passed on to the
                            ' caller.
                            objIAppXLS = GetObject(, "SolidEdge.Application")
                            objIDocXLS = objIAppXLS.ActiveDocument

                            ' Copies the graph bitmap onto pictCalRes through a temporary Graphics
                            ' that Using disposes.
                            Using objGraphics_Control As Graphics = pictCalRes.CreateGraphics()
                                objGraphics_Control.DrawImage(objBitmap_GraphDrawing, 0, 0)
                            End Using

                            ' Selects the force and XY-plane options to match the ForceGraph call
                            ' and the XY force value shown below.
                            optForce.Checked = True
                            optXYPlane.Checked = True

                            'Show x-Axis
                            ShowAxis_Graphs()

                            ' Starts at mid-span: half the shaft length times 1000. A length of
                            ' 0.4 gives 200.
                            XCoordinate = (calculateShaftLength() * 1000) / 2

                            ' Dividing by 1000 again means FormatUnit receives 0.2, formatted as a
                            ' distance by the active document's UnitsOfMeasure.
                            txtXCoordinate.Text = CStr( _
                                objIDocXLS.UnitsOfMeasure.FormatUnit( _
                                SolidEdgeConstants.UnitTypeConstants.igUnitDistance, _
                                XCoordinate / 1000))

                            Dim SliderPosition As Double

                            ' The slider is placed from the same XCoordinate, so the slider and
                            ' the text box show the same point.
                            SliderPosition = GetSliderValue(XCoordinate)

                            DrawSlider(CSng(SliderPosition))

                            'Force Graph
                            ForceGraph()

                            ' Shows the XY-plane force at the mid-span coordinate, formatted as a
                            ' force by the same document.
                            txtValue.Text = CStr( _
                                objIDocXLS.UnitsOfMeasure.FormatUnit( _
                                 SolidEdgeConstants.UnitTypeConstants.igUnitForce, _
                                  getForceValue_XY(XCoordinate)))

                            objIDocXLS = Nothing

                    End Select

                    ' The tab changes only when the input tab is showing. If another tab is
                    ' selected, it stays, and the options are not reset here.
                    If ChangeTab = True Then
                        If TabControl1.SelectedTab.Name = TabPage1.Name Then
                            optForce.Checked = True
                            optXYPlane.Checked = True
                            TabControl1.SelectedTab = TabPage2
                        End If
                    End If

                    ' Runs for any support count that passed both checks, not only for two
                    ' supports.
                    displayResults() 'Display the calculations results

                Else

                    TabControl1.SelectedTab = TabPage1
                    MsgBox(errStr4, MsgBoxStyle.Exclamation, ComponentTitle)

                End If

            Else

                TabControl1.SelectedTab = TabPage1

                MsgBox(errorStringTorque, MsgBoxStyle.Exclamation, ComponentTitle)

            End If

            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default

            objLinePen.Dispose()

        Catch ex As Exception
            ' Restores the cursor, then rethrows with Throw so the caller gets the original
            ' exception and stack.
            System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
            Throw
        End Try

    End Sub
End Class
End Namespace
