' Handles the beam form's loads-grid edits, the results tab, the result graphs with their
' draggable slider, and the checks on section dimensions. A grid edit goes through
' LetLoadParameters, which parses the text through the active Solid Edge document's
' UnitsOfMeasure, stores it on mBeams.Loads(ActiveLoadNumber), writes the formatted value back
' and, for load number or distance, redraws the beam. Opening the results tab runs Calculate,
' which checks torque and supports before SelectCalculatedResultsTab computes results and draws
' the graph with the slider at mid-span. DrawGraphAndSlider turns a pixel position into a
' millimetre X coordinate with DisplayXCoordinate, stores it in the shared XCoordinate and reads
' the value of the selected graph and plane there; GetSliderValue is the inverse mapping.
Option Strict Off
Option Explicit On

Imports SEERCommon

Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form

#Region "Private Variables"

#End Region

#Region "Controls"
#End Region

#Region "List Control Events"
    ''' <summary>
    ''' Called after a loads-grid cell is edited. The item type read back from the cell (nValue)
    ''' selects which load property the text updates. Because of On Error Resume Next, any failing
    ''' statement, such as GetObject when no Solid Edge instance is running, is skipped and
    ''' execution goes on with the next line, so a bad entry leaves the stored value or the cell
    ''' unchanged and raises no error.
    ''' </summary>
    Private Function LetLoadParameters(ByVal hItem As Object, ByVal hColumn As Object) As Boolean
        On Error Resume Next
        Dim SolidEdgeFile As SolidEdge.Framework.Interop.Application
        Dim SPart As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim nValue As Object

        Dim strUnit As Object
        Dim strValue As Object
        Dim nItemData As Object
        Dim nItem As Object
        ' Attaches to the running Solid Edge instance; its active document supplies the
        ' UnitsOfMeasure used to parse and format the entered text.
        SolidEdgeFile = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SPart = CType(SolidEdgeFile.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Dim nListItemValue As Object

        ' Reads the edited cell: strValue receives the text, nValue the item type that selects the
        ' case below, and nItemData the index used by the Load Number case.
        SELLoads.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, nItem, Nothing, strValue, Nothing, nValue, Nothing, Nothing, Nothing, Nothing, Nothing, nItemData)
        ' nValue is an Object, so it goes through a string to an Int32 before matching; a type
        ' outside 1 to 8 matches no case and only the selection-mode reset below runs.
        Select Case Convert.ToInt32(Convert.ToString(nValue))
            Case 1      'Load Number
                'enter load number
                ActiveLoadNumber = Convert.ToInt32(strValue(nItemData))
                'update graphic
                buildSELLoads(ActiveLoadNumber)
                ' Redraws the beam picture for the newly selected load, then adds the axis triad
                ' and blits bmpBeam onto the picture box.
                StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using gBeam As Graphics = pictureBeam.CreateGraphics
                    gBeam.DrawImage((bmpBeam), 0, 0)
                End Using
                pictureBeam.Refresh()
            ' Distance edits change the load order, so this case also re-sorts the loads and
            ' rebuilds the grid instead of only updating the cell.
            Case 2      'Distance
                'enter distance
                mBeams.Loads(ActiveLoadNumber).LoadDistance = ValidateDistance(SPart.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strValue)), mBeams.Loads(ActiveLoadNumber).LoadDistance)
                'set the load number
                ActiveLoadNumber = GetActiveLoadNumber(ActiveLoadNumber)
                ' Formats the value that was stored after validation, not the raw text, so the
                ' cell shows what was accepted in the same unit code used for parsing.
                strUnit = SPart.UnitsOfMeasure.FormatUnit(1, mBeams.Loads(ActiveLoadNumber).LoadDistance)
                'update graphic
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                ' The last argument is the literal 2, which matches this case's item type, where
                ' the other cases pass nValue back.
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, 2)
                ' Arrange the loads in ascending order of load distance
                mBeams.ArrangeLoadsAscendingOrder()
                ' rebuild the sellists to restore the sort order
                buildSELLoads(ActiveLoadNumber)
                ' The grid was rebuilt in sorted order first, so the graphic is redrawn from the
                ' re-sorted loads and the refreshed ActiveLoadNumber.
                StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using gBeam As Graphics = pictureBeam.CreateGraphics
                    gBeam.DrawImage((bmpBeam), 0, 0)
                End Using
                pictureBeam.Refresh()
            ' The force cases parse and format with the same unit code, so the cell is rewritten
            ' in the document's normalized display form, for example a value typed without units
            ' comes back with the document's unit appended.
            Case 3      'Pointing Force XY Plane
                'enter force value
                mBeams.Loads(ActiveLoadNumber).RadialForce_XYPlane = SPart.UnitsOfMeasure.ParseUnit(26, Convert.ToString(strValue))
                'set the unit
                strUnit = SPart.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(ActiveLoadNumber).RadialForce_XYPlane)
                'update graphic
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
            Case 4      'Pointing Force XZ Plane
                'enter the force value
                mBeams.Loads(ActiveLoadNumber).RadialForce_XZPlane = SPart.UnitsOfMeasure.ParseUnit(26, Convert.ToString(strValue))
                'set the unit
                strUnit = SPart.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(ActiveLoadNumber).RadialForce_XZPlane)
                'update graphic
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
            ' Bending moments are not parsed through Solid Edge units; GetDecimalValue receives
            ' the current value as a string, the typed text and the Newton-metre label, and the
            ' cell text is rebuilt by appending strUnitNewtonMetre to the formatted number.
            Case 5      'Bending Moment XY Plane
                'enter the value
                mBeams.Loads(ActiveLoadNumber).BendingMoment_XYPlane = GetDecimalValue(CStr(mBeams.Loads(ActiveLoadNumber).BendingMoment_XYPlane), CStr(strValue), strUnitNewtonMetre)
                strUnit = GetStringForDecimalNumber(mBeams.Loads(ActiveLoadNumber).BendingMoment_XYPlane) & " " & strUnitNewtonMetre
                'update the grid
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
            Case 6      'Bending Moment XZ Plane
                'enter the value
                mBeams.Loads(ActiveLoadNumber).BendingMoment_XZPlane = GetDecimalValue(CStr(mBeams.Loads(ActiveLoadNumber).BendingMoment_XZPlane), CStr(strValue), strUnitNewtonMetre)
                strUnit = GetStringForDecimalNumber(mBeams.Loads(ActiveLoadNumber).BendingMoment_XZPlane) & " " & strUnitNewtonMetre
                'update the grid
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
            Case 7      'Axial Force
                'enter the value
                mBeams.Loads(ActiveLoadNumber).AxialForce = SPart.UnitsOfMeasure.ParseUnit(26, Convert.ToString(strValue))
                'set the unit
                strUnit = SPart.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(ActiveLoadNumber).AxialForce)
                'update the grid
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
            ' Torque uses its own unit code for both parsing and formatting, distinct from the one
            ' used by the force cases.
            Case 8      'Torque
                'enter the value
                mBeams.Loads(ActiveLoadNumber).Torque = SPart.UnitsOfMeasure.ParseUnit(59, Convert.ToString(strValue))
                'set the unit
                strUnit = SPart.UnitsOfMeasure.FormatUnit(59, mBeams.Loads(ActiveLoadNumber).Torque)
                'update the grid
                nListItemValue = CType(2061, SELISTCTRLXLib.SELVItemMask)
                SELLoads.SetItem(hItem, hColumn, nListItemValue, 0, 0, strUnit, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 1, 0, nValue)
        End Select
        ' Restores single-row selection after every edit, whichever case ran, then releases the
        ' COM references.
        SELLoads.SingleRowSelection = True
        SPart = Nothing
        SolidEdgeFile = Nothing
    End Function
#End Region

#Region "Result Events"
    ''' <summary>
    ''' Only index 1 needs work: selecting it runs Calculate with its default ChangeTab of True,
    ''' which validates the beam and fills the results tab. Index 0 needs nothing.
    ''' </summary>
    Private Sub TabControl1_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControl1.SelectedIndexChanged
        Select Case TabControl1.SelectedIndex
            Case 0
            Case 1
                Calculate()
        End Select
    End Sub
    ''' <summary>
    ''' Runs the beam calculations, resets the result controls to Force on the XY plane, and draws
    ''' the graph with the slider at the picture's pixel centre. With 10% margins on each side,
    ''' Width/2 maps to exactly half the section length: for a 500 px picture, (250 − 50) / 400 =
    ''' 0.5, which matches the midpoint written to txtXCoordinate.
    ''' </summary>
    Private Function SelectCalculatedResultsTab() As Boolean
        On Error Resume Next
        Dim SolidEdgeFile As SolidEdge.Framework.Interop.Application
        Dim SPart As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim nSectionLength As Double
        SolidEdgeFile = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        SPart = CType(SolidEdgeFile.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        'calculate beam values
        BeamCalculations()
        ' Set X coordinate to middle length
        nSectionLength = mBeams.Section1.SectionLength / 2
        'Update XCoordinate text value
        txtXCoordinate.Text = SPart.UnitsOfMeasure.FormatUnit(1, nSectionLength)
        'Set option buttons
        optForce.Checked = True
        ' Resets the option buttons so GraphSelected and PlaneSelected correspond to a force graph
        ' on the XY plane before the graph is drawn.
        optXYPlane.Checked = True
        'Show Result graphics for XY plane beam and set the current coordinate to middle of beam
        StartBeamGraphics(grGraphs, pictureGraph.Width, pictureGraph.Height, ActiveLoadNumber, ActiveSupportNumber, True)
        ' Passes a pixel position, not a length; DrawGraphAndSlider converts it to millimetres
        ' itself.
        DrawGraphAndSlider(pictureGraph.Width / 2)
        Using gGraph As Graphics = pictureGraph.CreateGraphics
            gGraph.DrawImage((bmpGraphs), 0, 0)
        End Using
        pictureGraph.Refresh()
        ' Switches to the results page only after the bitmap has been painted.
        TabControl1.SelectedTab = TabPage2
        SolidEdgeFile = Nothing
        SPart = Nothing
    End Function
    ''' <summary>
    ''' Maps a pixel X on pictureGraph to a position along the beam in millimetres, rounded to a
    ''' whole number. The plotted area excludes a 10% margin on each side. Example: picture 500 px,
    ''' margin 50, plot width 400, section length 0.2 giving 200 mm; eX = 250 gives 200 × 200 / 400
    ''' = 100 mm.
    ''' </summary>
    Private Function DisplayXCoordinate(ByVal eX As Double) As Double
        Dim taX As Double
        Dim nGraphWidth As Double
        Dim nSectionlength As Double
        ' Writes the shared LeftRightMargin field; GetSliderValue and DrawGraphAndSlider recompute
        ' it the same way, so the three mappings stay consistent when the picture is resized.
        LeftRightMargin = pictureGraph.Width * 0.1
        nGraphWidth = pictureGraph.Width - (2 * LeftRightMargin)
        nSectionlength = mBeams.Section1.SectionLength * 1000
        taX = nSectionlength * (eX - LeftRightMargin) / nGraphWidth
        ' Snaps small overshoots to the beam ends: a value just below 0 (above −1) becomes 0, and
        ' one up to 5 mm past the end becomes the full length. Values further out are returned
        ' unclamped.
        If (taX > -1 And taX < 0) Then
            taX = 0
        End If
        If (taX > nSectionlength And taX < nSectionlength + 5) Then
            taX = nSectionlength
        End If
        DisplayXCoordinate = System.Math.Round(taX)
    End Function
    ''' <summary>
    ''' Redraws the result graph and a magenta vertical slider line at SliderPosition (pixels), sets
    ''' the shared XCoordinate in millimetres, and shows the selected quantity at that point in
    ''' txtValue. Any exception is swallowed, and the pen is disposed in Finally whatever happens.
    ''' </summary>
    Private Function DrawGraphAndSlider(ByVal SliderPosition As Double) As Boolean
        Dim SolidEdgeFile As SolidEdge.Framework.Interop.Application
        Dim SPart As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim taLength As Double
        Dim taValue As Double
        Dim nSliderPen As New Pen(Color.Magenta)
        Dim tXCoordinate As Double
        Try
            SolidEdgeFile = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            SPart = CType(SolidEdgeFile.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' Starts from a fresh graph bitmap so earlier slider lines are cleared before the new
            ' one is drawn.
            StartBeamGraphics(grGraphs, pictureGraph.Width, pictureGraph.Height, ActiveLoadNumber, ActiveSupportNumber, True)
            grGraphs.DrawLine(nSliderPen, Convert.ToSingle(SliderPosition), 0, Convert.ToSingle(SliderPosition), pictureGraph.Height)
            ' The graph routines and value getters work in millimetres, so the section length is
            ' scaled by 1000 here, matching DisplayXCoordinate.
            taLength = mBeams.Section1.SectionLength * 1000

            LeftRightMargin = pictureGraph.Width * 0.1
            Dim taWidth As Double
            taWidth = pictureGraph.Width - (2 * LeftRightMargin)
            tXCoordinate = Math.Round(DisplayXCoordinate(SliderPosition))
            ' XCoordinate is shared form state; the value getters below are handed it for the
            ' point under the slider.
            XCoordinate = tXCoordinate


            ' GraphSelected chooses the plot: 1 and 6 share the force drawing routine, 2 and 5
            ' share the moment routine, and each routine receives GraphSelected to tell the pair
            ' apart. PlaneSelected 1, 2 or 3 chooses the XY, XZ or Sum plane value.
            Select Case GraphSelected
                Case 1, 6 'Force or Shear
                    ForceGraph(taLength, grGraphs, taWidth, GraphSelected, PlaneSelected)
                    Select Case PlaneSelected
                        Case 1 'Graph displayed for the XY Plane
                            taValue = GetForceValuesForXYPlane(XCoordinate, GraphSelected)
                        Case 2 'Graph displayed for the XZ Plane
                            taValue = GetForceValuesForXZPlane(XCoordinate, GraphSelected)
                        Case 3 ' Graph displayed for the Sum Plane
                            taValue = GetForceValuesForSumPlane(XCoordinate, GraphSelected)
                    End Select
                    If GraphSelected = 1 Then
                        txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(26, taValue)
                    Else
                        ' Dividing by 10^-6 multiplies the value by one million before it is
                        ' formatted with unit code 27; the Torsion and Tension cases and the
                        ' bending case scale the same way.
                        txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(27, taValue / (10 ^ -6))
                    End If
                Case 2, 5 'Moment or Bending
                    MomentGraph(taLength, grGraphs, taWidth, GraphSelected, PlaneSelected)
                    Select Case PlaneSelected
                        Case 1 'Graph displayed for the XY Plane
                            taValue = GetMomentValuesForXYPlane(XCoordinate, GraphSelected)
                        Case 2 'Graph displayed for the XZ Plane
                            taValue = GetMomentValuesForXZPlane(XCoordinate, GraphSelected)
                        Case 3 ' Graph displayed for the Sum Plane
                            taValue = GetMomentValuesForSumPlane(XCoordinate, GraphSelected)
                    End Select
                    If GraphSelected = 2 Then
                        ' Passes the same string as both arguments, then the value is displayed
                        ' with the Newton-metre label instead of going through Solid Edge units.
                        taValue = GetDecimalValue(CStr(taValue), CStr(taValue), "")
                        txtValue.Text = GetStringForDecimalNumber(CStr(taValue)) & " " & strUnitNewtonMetre
                    Else
                        txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(27, taValue / (10 ^ -6))
                    End If
                Case 3 'Rotation
                    RotationGraph(taLength, grGraphs, taWidth, GraphSelected, PlaneSelected)
                    Select Case PlaneSelected
                        Case 1 'Graph displayed for the XY Plane 
                            taValue = RotationGraphValues(XCoordinate, 1)
                        Case 2 'Graph displayed for the XZ Plane
                            taValue = RotationGraphValues(XCoordinate, 2)
                        Case 3 ' Graph displayed for the Sum Plane
                            taValue = RotationGraphValues(XCoordinate, 3)
                    End Select
                    txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(2, taValue)
                Case 4 'Deflection
                    DeflectionGraph(taLength, grGraphs, taWidth, GraphSelected, PlaneSelected)
                    Select Case PlaneSelected
                        Case 1 'Graph displayed for the XY Plane
                            taValue = DeflectionGraphValues(XCoordinate, 1)
                        Case 2 'Graph displayed for the XZ Plane
                            taValue = DeflectionGraphValues(XCoordinate, 2)
                        Case 3 ' Graph displayed for the Sum Plane
                            taValue = DeflectionGraphValues(XCoordinate, 3)
                    End Select
                    ' Deflection values are divided by 1000 before formatting with unit code 1,
                    ' the same code used for the load distance.
                    txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(1, taValue / 1000)
                Case 7 'Torsion
                    TorsionGraph(taLength, grGraphs, taWidth)
                    ' Torsion and tension have no plane choice; the graph is drawn and read along
                    ' the beam alone.
                    txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(27, GetTorsionValues(XCoordinate) / (10 ^ -6))

                Case 8 'Tension
                    TensionGraph(taLength, grGraphs, taWidth)
                    txtValue.Text = SPart.UnitsOfMeasure.FormatUnit(27, GetTensionValues(XCoordinate) / (10 ^ -6))
            End Select
            ' The axis triad is drawn on grGraphs after the plot so it sits on top of the curves.
            DrawXYZAxisOnGraphs()
            ' Paint the resultant graph bitmap onto the picturebox
            Using gGraph As Graphics = pictureGraph.CreateGraphics
                gGraph.DrawImage(bmpGraphs, 0, 0)
            End Using
            pictureGraph.Refresh()
        Catch ex As Exception
        Finally
            SPart = Nothing
            nSliderPen.Dispose()
        End Try
    End Function
    ''' <summary>
    ''' Draws a small X/Y/Z axis triad in the lower-left of the beam picture and moves the axis
    ''' labels to the line ends. Example for a 400×200 picture: origin (8, 180); the Y line ends at
    ''' (8, 120), Z at (28, 150) and X at (40, 180).
    ''' </summary>
    Private Function DrawXYZAxisOnBeam() As Short
        Try
            Dim oxOffset As Single = pictureBeam.Width * 0.02
            Dim oyOffset As Single = pictureBeam.Height * 0.1
            Dim Xstart As Single, Ystart As Single, Xend As Single, Yend As Single
            'Draw Y Axis
            Xstart = oxOffset : Ystart = pictureBeam.Height - oyOffset : Xend = Xstart : Yend = pictureBeam.Height / 2 + oyOffset
            grBeam.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            lblY.Left = Xend
            lblY.Top = Yend
            'Draw Z Axis
            Xstart = oxOffset : Ystart = pictureBeam.Height - oyOffset : Xend = Xstart + pictureBeam.Width * 0.05 : Yend = Ystart - 1.5 * oyOffset
            grBeam.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            lblZ.Left = Xend
            lblZ.Top = Yend
            'Draw X Axis
            Xstart = oxOffset : Ystart = pictureBeam.Height - oyOffset : Xend = Xstart + pictureBeam.Width * 0.08 : Yend = Ystart
            grBeam.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            lblX.Left = Xend
            lblX.Top = Yend
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Draws the same axis triad on the graph picture with a smaller left offset (1% of the width)
    ''' and shorter X and Z lines.
    ''' </summary>
    Private Function DrawXYZAxisOnGraphs() As Short
        Try
            Dim oxOffset As Single = pictureGraph.Width * 0.01
            Dim oyOffset As Single = pictureGraph.Height * 0.1
            Dim Xstart As Single, Ystart As Single, Xend As Single, Yend As Single
            'Draw Y Axis
            Xstart = oxOffset : Ystart = pictureGraph.Height - oyOffset : Xend = Xstart : Yend = pictureGraph.Height / 2 + oyOffset
            grGraphs.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            ' The Y label is nudged right by one extra offset, unlike the beam version, so it is
            ' not drawn on the axis line.
            lblYY.Left = Xend + oxOffset
            lblYY.Top = Yend
            'Draw Z Axis
            Xstart = oxOffset : Ystart = pictureGraph.Height - oyOffset : Xend = Xstart + pictureGraph.Width * 0.04 : Yend = Ystart - 1.5 * oyOffset
            grGraphs.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            lblZZ.Left = Xend
            lblZZ.Top = Yend
            'Draw X Axis
            Xstart = oxOffset : Ystart = pictureGraph.Height - oyOffset : Xend = Xstart + pictureGraph.Width * 0.06 : Yend = Ystart
            grGraphs.DrawLine(Pens.Black, Xstart, Ystart, Xend, Yend)
            lblXX.Left = Xend
            lblXX.Top = Yend
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Inverse of DisplayXCoordinate: turns a millimetre position along the beam into a pixel X on
    ''' pictureGraph. Example: picture 500 px, margin 50, plot width 400, length 200 mm; 100 mm
    ''' gives 100 × 400 / 200 + 50 = 250. On an exception the Double default 0 is returned.
    ''' </summary>
    Private Function GetSliderValue(ByVal XCoordinate As Double) As Double
        Try
            Dim taGraphWidth As Double
            Dim taSectionLength As Double
            Dim tGraphWidth As Double
            LeftRightMargin = pictureGraph.Width * 0.1
            taSectionLength = mBeams.Section1.SectionLength * 1000
            ' The plot width is rounded to one decimal here, while DisplayXCoordinate uses it
            ' unrounded, so a round trip can differ by a fraction of a pixel.
            tGraphWidth = Math.Round(pictureGraph.Width - (2 * LeftRightMargin), 1)
            taGraphWidth = ((XCoordinate * tGraphWidth) / taSectionLength) + LeftRightMargin
            Return taGraphWidth
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Loads default dimensions for the current section type, on the same scale as SectionLength.
    ''' Only the dimensions named for that type change; slots and the inner diameter are zeroed, and
    ''' section types not listed are left untouched.
    ''' </summary>
    Private Sub GetDefaultSet()
        ' Check Previously Set Section Type
        Select Case mBeams.Section1.SectionType
            Case BeamSections.eSectionTpe.Circular
                mBeams.Section1.OutsideDiameter = 0.04
                mBeams.Section1.InsideDiameter = 0#
            Case BeamSections.eSectionTpe.Hexagonal
                mBeams.Section1.Height = 0.1
            Case BeamSections.eSectionTpe.Square
                mBeams.Section1.Width = 0.04
                mBeams.Section1.SlotWidth = 0#
            Case BeamSections.eSectionTpe.Rectangular
                With mBeams.Section1
                    .Width = 0.04
                    .Height = 0.03
                    .SlotWidth = 0#
                    .SlotHeight = 0#
                End With
            Case BeamSections.eSectionTpe.Triangular
                mBeams.Section1.Width = 0.06
                mBeams.Section1.Height = 0.06
            Case BeamSections.eSectionTpe.Trapezoidal
                With mBeams.Section1
                    .Width = 0.1
                    .Height = 0.15
                    .TopWidth = 0.075
                End With
            Case BeamSections.eSectionTpe.I_Beam
                With mBeams.Section1
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                    .TopWidth = 0.1
                End With
            Case BeamSections.eSectionTpe.L_Beam
                With mBeams.Section1
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                End With
            Case BeamSections.eSectionTpe.C_Channel
                With mBeams.Section1
                    .Width = 0.1
                    .Height = 0.15
                    .FlangeThickness = 0.01
                    .WebThickness = 0.01
                End With
        End Select
    End Sub
#End Region

#Region "Common Functions and Subs"
    ''' <summary>
    ''' Checks torque first and then support resolution; either failure returns to the definition
    ''' tab with a message and returns True, so a True result does not mean results were produced.
    ''' False comes only from an exception. When ChangeTab is False, a valid beam is checked without
    ''' recomputing or switching to the results tab.
    ''' </summary>
    Private Function Calculate(Optional ByVal ChangeTab As Boolean = True) As Boolean
        Try
            ' If the load torque angle is set leave beam calculation step
            If mBeams.CheckTorque() = False Then
                TabControl1.SelectedTab = TabPage1
                MsgBox(strErrorTorque, MsgBoxStyle.Exclamation, ComponentTitle)
                Return True
            End If

            ' check if beam ends are resolved otherwise go back to beam definition tab
            If mBeams.ResolveSupports = False Then
                TabControl1.SelectedTab = TabPage1
                MsgBox(strErrorSupportsCannotBeResolved, MsgBoxStyle.Exclamation, ComponentTitle)
                Return True
            Else
                If ChangeTab = True Then
                    SelectCalculatedResultsTab()
                End If
            End If

            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Delegates to the shared help helper with this form as the owner.
    ''' </summary>
    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub

    ''' <summary>
    ''' Accepts the new flange width only if it is strictly greater than the current web thickness,
    ''' otherwise keeps the original. Example: web 0.01 and new width 0.01 gives the original back.
    ''' </summary>
    Private Function CheckFlangeWidth(ByVal OriginalFlangeWidth As Double, ByVal NewFlangeWidth As Double) As Double
        Try
            Dim tWebThickness As Double
            tWebThickness = mBeams.Section1.WebThickness
            ' Flange width cannot be less than web thickness
            If NewFlangeWidth > tWebThickness Then
                CheckFlangeWidth = NewFlangeWidth
            Else
                CheckFlangeWidth = OriginalFlangeWidth
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Validates a web thickness against the current section. An I-beam needs it strictly below
    ''' both Width and TopWidth; an L-beam or C-channel only below Width. For any other section type
    ''' neither branch assigns a result, so the Double default 0 is returned.
    ''' </summary>
    Private Function CheckWebThickness(ByVal OriginalWebThickness As Double, ByVal NewWebThickness As Double) As Double
        Try
            Dim tWidth1 As Double
            Dim tWidth2 As Double
            tWidth1 = mBeams.Section1.Width
            tWidth2 = mBeams.Section1.TopWidth
            If mBeams.Section1.SectionType = BeamSections.eSectionTpe.I_Beam Then
                ' Web thickness cannot be more than either Width or Width2
                If NewWebThickness < tWidth1 And NewWebThickness < tWidth2 Then
                    CheckWebThickness = NewWebThickness
                Else
                    CheckWebThickness = OriginalWebThickness
                End If
            ElseIf mBeams.Section1.SectionType = BeamSections.eSectionTpe.L_Beam Or mBeams.Section1.SectionType = BeamSections.eSectionTpe.C_Channel Then
                ' Web thickness cannot be more than Width
                If NewWebThickness < tWidth1 Then
                    CheckWebThickness = NewWebThickness
                Else
                    CheckWebThickness = OriginalWebThickness
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' An I-beam or C-channel needs the height strictly above twice the flange thickness, and an
    ''' L-beam strictly above the thickness itself. Example: flange 0.01 on an I-beam rejects 0.02
    ''' and accepts 0.021. Other section types return 0.
    ''' </summary>
    Private Function CheckHeight(ByVal OriginalHeight As Double, ByVal NewHeight As Double) As Double
        Try
            Dim tThick As Double
            tThick = mBeams.Section1.FlangeThickness
            ' Check height for I Beam
            If mBeams.Section1.SectionType = BeamSections.eSectionTpe.I_Beam Or mBeams.Section1.SectionType = BeamSections.eSectionTpe.C_Channel Then
                ' Height must be more than twice the flange thickness
                If NewHeight > 2 * tThick Then
                    CheckHeight = NewHeight
                Else
                    CheckHeight = OriginalHeight
                End If
            ElseIf mBeams.Section1.SectionType = BeamSections.eSectionTpe.L_Beam Then
                ' Height must be more than the flange thickness
                If NewHeight > tThick Then
                    CheckHeight = NewHeight
                Else
                    CheckHeight = OriginalHeight
                End If
            End If
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' An I-beam or C-channel needs the flange thickness strictly below half the height, and an
    ''' L-beam strictly below the full height. Example: height 0.15 on an I-beam rejects 0.075 and
    ''' keeps the original. Other section types return 0.
    ''' </summary>
    Private Function CheckFlangeThickness(ByVal OriginalFlangeThickness As Double, ByVal NewFlangeThickness As Double) As Double
        Try
            Dim taHeight As Double
            taHeight = mBeams.Section1.Height
            If mBeams.Section1.SectionType = BeamSections.eSectionTpe.I_Beam Or mBeams.Section1.SectionType = BeamSections.eSectionTpe.C_Channel Then
                ' Flange thickness cannot be .5 times the height
                If NewFlangeThickness < 0.5 * taHeight Then
                    CheckFlangeThickness = NewFlangeThickness
                Else
                    CheckFlangeThickness = OriginalFlangeThickness
                End If
            ElseIf mBeams.Section1.SectionType = BeamSections.eSectionTpe.L_Beam Then
                ' Flange thickness cannot be more than height
                If NewFlangeThickness < taHeight Then
                    CheckFlangeThickness = NewFlangeThickness
                Else
                    CheckFlangeThickness = OriginalFlangeThickness
                End If
            End If
        Catch ex As Exception

        End Try
    End Function

#End Region

End Class
End Namespace
