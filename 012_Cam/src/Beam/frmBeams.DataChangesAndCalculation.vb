' Handles edits in the three list controls (beam section parameters, supports and loads), writes
' each edited value into the shared mBeams model, then rebuilds the lists and redraws the beam
' picture. The graph and plane option handlers read the X coordinate text through the active Solid
' Edge document's units and redraw the result graph and slider. BeamCalculations runs the section
' and beam calculations on dimensions scaled by 1000, stores support rotations and load
' deflections back into mBeams, and rebuilds both result lists. Most handlers use On Error Resume
' Next, so a failing statement is skipped and the handler carries on. The Paint handlers repaint
' the picture boxes from their cached bitmaps.
Option Strict Off
Option Explicit On

Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared, so every instance of this form reads and writes the same beam model.
    ''' </summary>
    Private Shared mBeams As SEERBeams

    ''' <summary>
    ''' The row's Name, converted to an integer, picks the action: 1 changes the section type, 2
    ''' changes the length, 12, 32 and 43 toggle the hole, and any other row is handed to the setter
    ''' for the current section type.
    ''' </summary>
    Private Sub SELBeamParameters_DataChanged(sender As Object, e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELBeamParameters.DataChanged
        Dim Value As Object
        Dim Name As Object
        Dim Style As Object
        Dim Condition As Object
        Dim lf As Short
        ' Any statement that fails, such as GetObject when no Solid Edge instance is running, is
        ' skipped and execution continues with the next line.
        On Error Resume Next

        SELBeamParameters.Refresh()
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")


        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = oApp.ActiveDocument

        ' GetItem fills Style, Value, Name and Condition by reference for the edited cell;
        ' Condition carries the new section type and Style decides the hole toggle below.
        SELBeamParameters.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, Style, Nothing, Value, Nothing, Name, Nothing, Nothing, Nothing, Nothing, Nothing, Condition)


        Select Case Convert.ToInt32(Convert.ToString(Name))
            Case 1
                ' The hole is cleared and GetDefaultSet runs before the list is rebuilt, so the
                ' rebuilt rows show the new type's values.
                mBeams.Section1.SectionType = Convert.ToInt32(Condition)
                mBeams.Section1.Hole = False
                GetDefaultSet()
                buildSELBeamParameters()

            Case 2
                ' ParseUnit reads the typed text in the document's units, and FormatUnit writes
                ' the stored length back into the cell, so the cell shows the normalised text
                ' rather than the raw input.
                mBeams.Section1.SectionLength = oSEDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(Value))

                Dim vvvalue As Object = oSEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.SectionLength)
                Dim vstyle As Integer = 2061
                SELBeamParameters.SetItem(e.hItem, e.hColumn, vstyle, 0, 0, vvvalue, 0, 0, "", 0, 0, 1, 0, Name)

                ' Adjust any location of supports or loads that are now longer than the beam
                For lf = 0 To mBeams.SupportCount
                    ' Clamping happens before the lists are rebuilt so they show the moved
                    ' positions; for example, if the length drops to 0.5 a support at 0.8 is moved
                    ' to 0.5.
                    If mBeams(lf).SupportDistance > mBeams.Section1.SectionLength Then
                        mBeams(lf).SupportDistance = mBeams.Section1.SectionLength
                    End If
                Next lf

                buildSELSupports(ActiveSupportNumber)

                For lf = 0 To mBeams.LoadCount
                    If mBeams.Loads(lf).LoadDistance > mBeams.Section1.SectionLength Then
                        mBeams.Loads(lf).LoadDistance = mBeams.Section1.SectionLength
                    End If
                Next lf

                buildSELLoads(ActiveLoadNumber)

                ' The beam is redrawn for the active load and support, the axes are added, and
                ' bmpBeam is copied onto the picture box; the Paint handler shows the same bitmap
                ' when the control is refreshed.
                StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using g As System.Drawing.Graphics = pictureBeam.CreateGraphics
                    g.DrawImage(bmpBeam, 0, 0)
                End Using
                pictureBeam.Refresh()
            Case 12, 32, 43
                ' The hole toggle is applied only while EditFlag is False, but the list is rebuilt
                ' either way; Style 7 turns the hole on and sizes it at half the outer size, for
                ' example a 40 by 20 rectangle gets a 20 by 10 slot.
                If EditFlag = False Then
                    If Convert.ToInt32(Style) = 7 Then
                        mBeams.Section1.Hole = True
                        Select Case mBeams.Section1.SectionType

                            Case BeamSections.eSectionTpe.Circular
                                mBeams.Section1.InsideDiameter = mBeams.Section1.OutsideDiameter / 2

                            Case BeamSections.eSectionTpe.Square
                                mBeams.Section1.SlotWidth = mBeams.Section1.Width / 2

                            Case BeamSections.eSectionTpe.Rectangular
                                mBeams.Section1.SlotWidth = mBeams.Section1.Width / 2
                                mBeams.Section1.SlotHeight = mBeams.Section1.Height / 2

                        End Select

                    Else
                        ' Turning the hole off zeroes the inner dimensions, so later section
                        ' calculations treat the section as solid.
                        mBeams.Section1.Hole = False
                        Select Case mBeams.Section1.SectionType
                            Case BeamSections.eSectionTpe.Circular
                                mBeams.Section1.InsideDiameter = 0

                            Case BeamSections.eSectionTpe.Square
                                mBeams.Section1.SlotWidth = 0

                            Case BeamSections.eSectionTpe.Rectangular
                                mBeams.Section1.SlotWidth = 0
                                mBeams.Section1.SlotHeight = 0

                        End Select
                    End If

                End If
                buildSELBeamParameters()
            Case Else
                ' Section types not listed here fall through to an empty Case Else, so the edit is
                ' not written to the model.
                Select Case mBeams.Section1.SectionType
                    Case BeamSections.eSectionTpe.Circular
                        LetCircularParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.Hexagonal
                        LetHexagonalParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.Square
                        LetSquareParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.Rectangular
                        LetRectangularParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.Triangular
                        LetTriangularParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.Trapezoidal
                        LetTrapezoidalParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.I_Beam
                        LetIBeamParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.L_Beam
                        LetLBeamParameters(e.hItem, e.hColumn, Name, Value)
                    Case BeamSections.eSectionTpe.C_Channel
                        LetCChannelParameters(e.hItem, e.hColumn, Name, Value)
                    Case Else
                End Select

        End Select
        oApp = Nothing
        oSEDoc = Nothing
        ' After any parameter edit the list returns to single-row selection and is repainted.
        SELBeamParameters.SingleRowSelection = True
        SELBeamParameters.Refresh()
    End Sub

    ''' <summary>
    ''' The edit is written first, then the support list and the beam picture are rebuilt from the
    ''' model; because errors are skipped, the cursor is still reset at the end.
    ''' </summary>
    Private Sub SELSupports_DataChanged(sender As Object, e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELSupports.DataChanged
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        SELSupports.Refresh()
        LetSupportParameters(e.hItem, e.hColumn)

        buildSELSupports(ActiveSupportNumber)
        StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
        DrawXYZAxisOnBeam()
        Using g As System.Drawing.Graphics = pictureBeam.CreateGraphics
            g.DrawImage(bmpBeam, 0, 0)
        End Using
        pictureBeam.Refresh()

        SELSupports.Refresh()
        Me.Cursor = Cursors.Default
    End Sub

    ''' <summary>
    ''' Unlike the support handler, this one writes the load edit and refreshes the list but does
    ''' not redraw the beam picture.
    ''' </summary>
    Private Sub SELLoads_DataChanged(sender As Object, e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELLoads.DataChanged
        On Error Resume Next
        SELLoads.Refresh()
        LetLoadParameters(e.hItem, e.hColumn)

        SELLoads.Refresh()
    End Sub

    ''' <summary>
    ''' Shared by all eight graph option buttons; each button's Tag is the graph number.
    ''' CheckedChanged fires for the button being cleared as well as the one being set, so only the
    ''' checked button redraws.
    ''' </summary>
    Private Sub GraphOptionHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles optShear.CheckedChanged, optBend.CheckedChanged, optTorsion.CheckedChanged, optTension.CheckedChanged, optForce.CheckedChanged, optMoment.CheckedChanged, optRotation.CheckedChanged, optDeflection.CheckedChanged
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        GraphSelected = sender.Tag
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = oApp.ActiveDocument

        If sender.Checked Then
            optXYPlane.Enabled = True
            optXZPlane.Enabled = True
            optSum.Enabled = True

            ' Graphs 7 and 8 disable the plane choices; every other graph enables them again.
            Select Case CInt(sender.tag)
                Case 7, 8
                    optXYPlane.Enabled = False
                    optXZPlane.Enabled = False
                    optSum.Enabled = False
                Case Else
            End Select

            XCoordinate = XCoordinate / 1000
            ' The X coordinate text is parsed in document units and then scaled by 1000, the same
            ' scale BeamCalculations uses for lengths; for example a parsed 0.25 becomes 250
            ' before it is mapped to a slider position.
            XCoordinate = oSEDoc.UnitsOfMeasure.ParseUnit(1, txtXCoordinate.Text)
            XCoordinate = XCoordinate * 1000
            Dim sliderValue As Double = GetSliderValue(XCoordinate)
            DrawGraphAndSlider(sliderValue)
            Me.Cursor = Cursors.Default

        End If
        oApp = Nothing
        oSEDoc = Nothing
    End Sub

    ''' <summary>
    ''' PlaneSelected comes from the button's Tag: 1 labels the results Y and Z, 2 swaps them, and 3
    ''' shows the sum label and clears the second label.
    ''' </summary>
    Private Sub PlaneOptionHandler(ByVal sender As Object, ByVal e As System.EventArgs) Handles optXYPlane.CheckedChanged, optXZPlane.CheckedChanged, optSum.CheckedChanged
        On Error Resume Next
        Me.Cursor = Cursors.WaitCursor
        PlaneSelected = sender.Tag
        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim oSEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        If sender.Checked Then
            Select Case PlaneSelected
                Case 1
                    lblYY.Text = strY
                    lblZZ.Text = strZ
                Case 2
                    lblYY.Text = strZ
                    lblZZ.Text = strY
                Case 3
                    lblYY.Text = strSumPlane
                    lblZZ.Text = Nothing
            End Select
            oApp = GetObject(, "SolidEdge.Application")
            oSEDoc = oApp.ActiveDocument
            XCoordinate = XCoordinate / 1000
            XCoordinate = oSEDoc.UnitsOfMeasure.ParseUnit(1, txtXCoordinate.Text)
            XCoordinate = XCoordinate * 1000
            Dim sliderValue As Double = GetSliderValue(XCoordinate)
            DrawGraphAndSlider(sliderValue)
            ' After redrawing, the graph bitmap is copied straight onto the picture box so the new
            ' plane shows at once.
            Using g As System.Drawing.Graphics = pictureGraph.CreateGraphics
                g.DrawImage(bmpGraphs, 0, 0)
            End Using
        End If

        Me.Cursor = Cursors.Default
        oApp = Nothing
        oSEDoc = Nothing
    End Sub

    Private Sub pictureBeam_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictureBeam.Paint
        ' Mono may paint before the first Activated made the bitmap.
        If bmpBeam IsNot Nothing Then e.Graphics.DrawImage(bmpBeam, 0, 0)
    End Sub

    ''' <summary>
    ''' Repaints from the cached bmpGraphs, so nothing is drawn until the graph bitmap exists.
    ''' </summary>
    Private Sub pictureGraph_Paint(sender As Object, e As PaintEventArgs) Handles pictureGraph.Paint
        'Paint your graphic here
        If bmpGraphs IsNot Nothing Then e.Graphics.DrawImage(bmpGraphs, 0, 0)
    End Sub

    ''' <summary>
    ''' Copies the caption strings and the configured font onto the form's controls, returning False
    ''' if any assignment throws; captions after the failing line are then left unchanged.
    ''' </summary>
    Public Function SetStringsForControls() As Boolean
        Try
            Dim Normal As New System.Drawing.Font(Font_Name, Font_Size)
            Me.Font = Normal
            Me.Text = ComponentTitle
            TabPage1.Text = strDesignParameters
            TabPage2.Text = strCalculatedResults
            btnCalculate.Text = strCalculate
            btnCancel.Text = strCancel
            btnCreate.Text = strCreate
            btnHelp.Text = strHelp
            btnMaterial.Text = strMaterial
            btnSaveAs.Text = StrReport
            groupSections.Text = strBeamParameters
            groupSupports.Text = strSupports
            btnAddSupport.Text = strAddSupport
            btnRemoveSupport.Text = strRemoveSupport
            groupLoads.Text = strLoads
            btnAddLoad.Text = strAddLoad
            btnRemoveLoad.Text = strRemoveLoad
            lblX.Text = strX
            lblY.Text = strY
            lblZ.Text = strZ
            lblXX.Text = strX
            lblYY.Text = strY
            lblZZ.Text = strZ
            groupGraphOptions.Text = strGraphOptions
            lblXCoordinate.Text = strXCoordinate
            lbl.Text = " :"
            ' Depends on lbl.Text being set on the line above.
            lblXC.Text = strX & lbl.Text
            lblValue.Text = strValue
            optForce.Text = strForce
            optMoment.Text = strMoment
            optRotation.Text = strRotation
            optDeflection.Text = strDeflection
            optBend.Text = strBend
            optShear.Text = strShear
            optTorsion.Text = strTorsion
            optTension.Text = strTension
            optXYPlane.Text = strXYPlane
            optXZPlane.Text = strXZPlane
            optSum.Text = strSumPlane
            groupXYPlaneResults.Text = strXYPlane
            groupXZPlaneResults.Text = strXZPlane


            Return True
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Builds one-based number labels for the support and load selectors; with two supports
    ''' vSupportNumber becomes "1" and "2", and a count of zero gives an empty array.
    ''' </summary>
    Private Function InitialiseArrays() As Boolean
        Try
            Dim sf As Short

            ' Initialise Support array to Load mBeams.Supportcount
            ReDim vSupportNumber(0 To mBeams.SupportCount - 1)
            For sf = 1 To mBeams.SupportCount
                vSupportNumber(sf - 1) = CStr(sf)
            Next sf

            ReDim vLoadNumber(0 To mBeams.LoadCount - 1)
            For sf = 1 To mBeams.LoadCount
                vLoadNumber(sf - 1) = CStr(sf)
            Next sf

        Catch ex As Exception
        End Try
    End Function

    ' Function BeamCalculations
    ' Calculates the required variables for the beam component
    Private Function BeamCalculations() As Boolean

        ' Any exception returns False and skips every later step, including the result list
        ' rebuilds.
        Try
            Dim sf As Short
            Dim Support1 As Double
            Dim Support2 As Double
            Dim LoadXVar As Double

            With mBeams.Section1
                ' Stored dimensions are multiplied by 1000 before the calculation routines, so a
                ' stored length of 0.5 is passed as 500.
                SectionCalculations(.SectionType, .SectionLength * 1000, .OutsideDiameter * 1000, .InsideDiameter * 1000, .Height * 1000, .Width * 1000, .SlotHeight * 1000, .SlotWidth * 1000, .TopWidth * 1000, .FlangeThickness * 1000, .WebThickness * 1000)
            End With

            buildSELBeamParameters()

            ' The order matters: section values first, then the beam calculation, then the
            ' rotation and deflection values that the graph lookups below read.
            StartBeamCalculations()

            RotationDeflectionValues()
            ' Rotations are sampled at the first support and, only when there are exactly two
            ' supports, at the second, whose position is truncated first, for example 1234.7 to
            ' 1234.
            Support1 = mBeams(1).SupportDistance * 1000
            mBeams(1).Rotation_XYPlane = RotationGraphValues(Support1, 1)
            mBeams(1).Rotation_XZPlane = RotationGraphValues(Support1, 2)

            If mBeams.SupportCount = 2 Then
                Support2 = mBeams(2).SupportDistance * 1000
                mBeams(2).Rotation_XYPlane = RotationGraphValues(Int(Support2), 1)
                mBeams(2).Rotation_XZPlane = RotationGraphValues(Int(Support2), 2)
            End If


            For sf = 1 To mBeams.LoadCount
                LoadXVar = mBeams.Loads(sf).LoadDistance * 1000
                ' Deflections are sampled at each load position on the scaled axis and divided by
                ' 1000 to return to stored units.
                mBeams.Loads(sf).Deflection_XYPlane = DeflectionGraphValues(LoadXVar, 1) / 1000
                mBeams.Loads(sf).Deflection_XZPlane = DeflectionGraphValues(LoadXVar, 2) / 1000


            Next sf

            ' The result lists are rebuilt last, so they show the values just stored in mBeams.
            buildSELResultsXYPlane()
            buildSELResultsXZPlane()
            Return True

        Catch ex As Exception
            Return False
        End Try

    End Function

End Class
End Namespace
