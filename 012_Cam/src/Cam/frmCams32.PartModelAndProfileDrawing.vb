' Parses a saved cam definition string into the shared Cam object, builds or rebuilds the cam as a
' Solid Edge part, and draws the cam profile and motion graph on off-screen bitmaps that are
' copied to picture boxes. seperate_Data fills Cam and EditCamProfileName. CreatePart opens a
' part, either a new one from the install template or the file of the preselected occurrence. It
' then calls ModelABlock, which in edit mode deletes the extrusion named EditCamProfileName before
' creating the new profile, and finally saves and closes the part. For drawing, AdjustScale and
' AdjustGraphScale set each Graphics transform through ChangeScale and then ChangeOrigin.
' DrawCamProfile relies on AdjustScale having run first, because it reads the
' ScaleWidth/ScaleHeight values that AdjustScale sets.
Namespace Cam
    Partial Friend Class frmCams32
        Inherits System.Windows.Forms.Form

        'PROFILE DISPLAY

        'GRAPH DISPLAY

        'TEST LABELS

        Private Sub seperate_Data(ByVal originalData As String)
            ' Fields are read by fixed position, so the order in the saved string is the contract.
            Dim returnString() As String
            Dim delimeter As String
            Dim headerString As String
            ' sCounter walks the variable part of the record, starting at field 13.
            Dim sCounter, counter As Short

            ' Any failure, such as too few fields (index out of range) or a conversion error, is
            ' caught and reported as loadStatus = 2. Fields assigned before the failure keep their
            ' new values.
            Try
                'Determine string & delimeter for search criteria
                headerString = "SEERCM"
                delimeter = "#ER#"

                'Separate data by seperator
                returnString = Split(originalData, delimeter)

                ' With no delimiter present, Split returns a single element, so the routine exits
                ' without touching Cam or loadStatus. An empty input string also takes this path.
                If UBound(returnString) = 0 Then Exit Sub

                'get regional settings information and store it
                Dim TempRegionalSettings As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

                ' The header field must equal "SEERCM" plus the chosen standard, e.g. StdChoosen =
                ' 1 requires "SEERCM1". Data saved under another standard sets loadStatus = 2.
                With Cam
                    'Add standard being used into the header to search for
                    headerString = headerString & CStr(StdChoosen)

                    'Look for standard atribute
                    If returnString(0) = headerString Then
                        ' Fields 1 to 9 pass through the regional-settings conversion so the
                        ' decimal separator matches the local culture.
                        .PitchRadius = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(1))
                        .CamWidth = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(2))
                        .FollowerRadius = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(3))
                        .RollerWidth = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(4))
                        .Eccentricity = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(5))
                        .cycleTime = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(6))
                        .CycleSpeed = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(7))
                        .ShaftDiameter = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(8))
                        .ShaftWidth = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(9))
                        ' Fields 10 to 12 are assigned as raw strings with no localisation.
                        .ForceOnRoller = returnString(10)
                        .WeightOfAccElement = returnString(11)
                        .SpringRating = returnString(12)

                        'default counters
                        sCounter = 13
                        ' Each of the three segments consumes seven consecutive fields: segment 1
                        ' uses 13 to 19, segment 2 uses 20 to 26 and segment 3 uses 27 to 33. The
                        ' loop leaves sCounter at 34.
                        For counter = 1 To 3
                            .Item(counter).Profiles = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).StartingAngle = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).EndingAngle = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).InitialLift = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).FinalLift = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).MaxRequiredLiftInput = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                            .Item(counter).Step_Renamed = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                            sCounter = sCounter + 1
                        Next counter

                        ' Materials take fields 34 to 39, the specific pressure takes 40 and the
                        ' profile name takes 41, so a complete record needs 42 fields.
                        .MatID1 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1
                        .ModOfElasticity1 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1
                        .PoissonsRatio1 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1

                        .MatID2 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1
                        .ModOfElasticity2 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1
                        .PoissonsRatio2 = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1

                        .AllSpecficPressure = TempRegionalSettings.Convert_DecimalNumToLocalisedDecimalNum(returnString(sCounter))
                        sCounter = sCounter + 1

                        ' The profile name is kept unconverted because ModelABlock compares it
                        ' with an extrusion's SystemName in edit mode.
                        EditCamProfileName = returnString(sCounter)
                    Else
                        'Send error information
                        loadStatus = 2
                    End If
                End With
            Catch ex As Exception
                'Return error information
                loadStatus = 2
            End Try

        End Sub

        ''' <summary>
        ''' Returns the full path of the saved part on success and "" when the save produced no
        ''' file. When modelling fails it exits early and returns Nothing.
        ''' </summary>
        Public Function CreatePart() As String
            ' Resume Next means a failing call is skipped and the following statements still run,
            ' using whatever values the variables hold.
            On Error Resume Next

            ' Get the Machine part file template
            Dim pFlag As Boolean
            Dim nFlag As Short
            Dim aDoc As SolidEdge.Framework.Interop.Application
            Dim aPartDoc As SolidEdge.Part.Interop.PartDocument
            Dim pstrShaftFullName As String
            Dim objSelSet As SolidEdge.Framework.Interop.SelectSet
            Dim strDescription As String

            Dim oAssemblydoc As SolidEdge.Assembly.Interop.AssemblyDocument
            Dim oPartDocument As SolidEdge.Assembly.Interop.AssemblyDocument
            Dim oDocument As Object
            Dim seerDir As String

            strDescription = ""

            ' Attaches to an already running Solid Edge instance rather than starting one.
            aDoc = GetObject(, "SolidEdge.Application")

            If aDoc.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                oDocument = oAssemblydoc
            ElseIf aDoc.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                oDocument = oPartDocument
            End If

            '*************************************************************************************
            'Create a new part base document
            '*************************************************************************************
            Dim objRegistry As New SEERCommon.SEERRegistryClass("DTSEERV19")
            ' The template path is the install directory from the registry plus "\SEER_Cam.par".
            seerDir = objRegistry.ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.Install_Dir)
            objRegistry = Nothing

            seerDir = seerDir & "\" & "SEER_Cam.par"

            'Create a new part
            If EditFlag = False Then
                ' In new mode the part is created from the template, which becomes the document
                ' ModelABlock works on.
                aPartDoc = aDoc.Documents.Add("solidedge.partdocument", seerDir)
            Else
                'Check preselected part
                oDocument = aDoc.ActiveDocument
                ' Edit mode requires the cam occurrence to be first in the active document's
                ' selection. Its file is reopened, and oDocument keeps the assembly for the update
                ' after saving.
                objSelSet = oDocument.SelectSet
                pstrShaftFullName = objSelSet.Item(1).OccurrenceFileName

                aPartDoc = aDoc.Documents.Open(pstrShaftFullName)
            End If

            '*************************************************************************************
            'Model All Geometry
            '*************************************************************************************
            nFlag = ModelABlock()

            ' Statuses 1 and 2 get specific messages. Any other nonzero status, such as an error
            ' number from ModelABlock's trap, closes the part with no message.
            Select Case nFlag
                Case 1
                    MsgBox(ErrString3, MsgBoxStyle.Information, Me.Text)
                Case 2
                    MsgBox(ErrString4, MsgBoxStyle.Information, Me.Text)
                Case Else

            End Select

            ' Any nonzero status discards the part without saving.
            If nFlag <> 0 Then
                aPartDoc.Close(False)
                Exit Function
            End If

            '*************************************************************************************
            'Set Custom/Design Document Properties
            '*************************************************************************************

            If nFlag = 0 Then

                'Save Data
                Call Let_SEProperties()

                'save history
                Dim iosetting As New SEERCommon.SEERIOProperties
                ' The history is written before the part save, so it is stored even if the save is
                ' later cancelled.
                iosetting.Save_LastCommand(concat_Data(), 1)

                ' Alerts are enabled before Save so that Solid Edge can show its prompts during
                ' the save.
                aDoc.DisplayAlerts = True

                'Save Part File
                aPartDoc.Save()
                System.Windows.Forms.Application.DoEvents()

                ' An empty Path means the document was never written to a file, for example when
                ' the save prompt was cancelled, and that counts as failure.
                If aPartDoc.Path = "" Then
                    pFlag = False
                Else
                    'Make sure save dialog is closed
                    System.Windows.Forms.Application.DoEvents()

                    ' The full name is read before Close because the document object is released
                    ' straight after.
                    strDescription = aPartDoc.FullName

                    aPartDoc.Close(False)
                    System.Windows.Forms.Application.DoEvents()

                    aPartDoc = Nothing
                    pFlag = True
                End If

                If pFlag = False Then
                    'Relinquish process
                    'OR
                    'Close part without saving if a problem exists
                    CreatePart = ""

                    aPartDoc.Close(False)
                    System.Windows.Forms.Application.DoEvents()

                    'Clear part objects
                    oDocument = Nothing
                    oAssemblydoc = Nothing
                    oPartDocument = Nothing
                    objSelSet = Nothing
                    aPartDoc = Nothing
                    aDoc = Nothing
                End If

                If pFlag = True Then
                    CreatePart = strDescription

                    aPartDoc.Close(False)
                    System.Windows.Forms.Application.DoEvents()

                    ' In edit mode the owning assembly is refreshed so the occurrence shows the
                    ' rewritten part.
                    If EditFlag = True Then
                        oDocument.UpdateDocument()
                    End If

                    'Clear part objects
                    oDocument = Nothing
                    oAssemblydoc = Nothing
                    oPartDocument = Nothing
                    objSelSet = Nothing
                    aPartDoc = Nothing
                    aDoc = Nothing
                End If

            End If

        End Function

        ''' <summary>
        ''' Returns the status from RSE_Camprofile, or the runtime error number when an error jumps
        ''' to err_trap.
        ''' </summary>
        Public Function ModelABlock() As Short
            On Error GoTo err_trap

            Dim oParts As SolidEdge.Part.Interop.Models
            Dim preselectedPart As SolidEdge.Part.Interop.Model
            Dim aEProtru As SolidEdge.Part.Interop.ExtrudedProtrusion

            Dim ReturnStatus As Short

            ' Define a dimension array
            Dim dimArray(2) As SEERModel.clsCamsModel.dim_array

            Dim idx01 As Short

            Dim SolidCamMdlng As SEERModel.clsCamsModel
            SolidCamMdlng = New SEERModel.clsCamsModel

            If EditFlag = True Then
                ' Expects the active document to be the part that CreatePart has just opened.
                oParts = CType(CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument, SolidEdge.Part.Interop.PartDocument).Models
                ' The loop leaves preselectedPart set to the last model in the collection.
                For idx01 = 1 To oParts.Count
                    preselectedPart = oParts.Item(idx01)
                Next

                ' Only the first extrusion whose SystemName matches the saved profile name is
                ' deleted, so the new profile replaces it instead of being added beside it.
                For Each aEProtru In preselectedPart.ExtrudedProtrusions
                    If aEProtru.SystemName = EditCamProfileName Then
                        aEProtru.Delete()
                        Exit For
                    End If
                Next
            End If

            ShaftDiameter = Cam.ShaftDiameter
            ShaftWidth = Cam.ShaftWidth

            ' Initialise the dimension array for the radius and thickness only
            dimArray(1).dim_name = "SD"
            ' The Cam values are multiplied by 1000, e.g. 0.025 becomes 25. Only elements 1 and 2
            ' of the three-element array are filled.
            dimArray(1).dim_value = ShaftDiameter * 1000 ' Convert to mm
            dimArray(2).dim_name = "SL"
            dimArray(2).dim_value = ShaftWidth * 1000

            ' Create the part document
            Dim CamProfile As SEERModel.clsCamsModel.SystemNames
            ' CamProfile is filled by the call and returns the system names of the created
            ' geometry.
            ReturnStatus = SolidCamMdlng.RSE_Camprofile(gArray, xPoint2 / 1000, yPoint2 / 1000, 3, BufferSize, Cam.CamWidth * 1000, dimArray, CamProfile)

            ' Storing the new name lets a later edit find and delete this extrusion.
            EditCamProfileName = CamProfile.CamProfileName

            aEProtru = Nothing
            preselectedPart = Nothing
            SolidCamMdlng = Nothing

            ' Return the status of the part model subroutine
            Return ReturnStatus
' The error path releases the same objects as the success path and returns Err.Number as the
' status.
err_trap:
            ' Keep the number of the error that occurred in the model building of Cam
            ReturnStatus = Err.Number
            aEProtru = Nothing
            preselectedPart = Nothing
            SolidCamMdlng = Nothing

            ' Return the status of the part model subroutine
            Return ReturnStatus
        End Function

        ''' <summary>
        ''' TranslateTransform prepends by default, so the shift is given in the already scaled
        ''' world units, not in pixels.
        ''' </summary>
        Private Sub ChangeOrigin(ByVal tempGraphics As System.Drawing.Graphics, ByVal tempX As Double, ByVal tempY As Double)
            '	TRANSLATE FUNCTION
            '	translate shifts the grid's x,y 0 position, but the rotation algorithm pivots around
            '	x=0, y=0 location, not the graph's location.
            '	so in order to rotate a rectangle around its own center, we need to translate to the center
            '	of the rectangle, then rotate it. as soon as we rotate it, our reference 0,0 is
            '	no longer the upper left corner of the rectangle, but the center. drawing boundaries will
            '	need to be adjusted.

            tempGraphics.TranslateTransform(tempX, tempY)
        End Sub

        ''' <summary>
        ''' Maps the world range leftX..rightX and topY..bottomY onto the pixel size. For example,
        ''' 400 px over a range of 0..200 gives a scale of 2. When the range is zero, callers must
        ''' substitute a non-zero value first.
        ''' </summary>
        Private Sub ChangeScale(ByVal tempGraphicsObject As System.Drawing.Graphics, ByVal graphicsWidth As Integer, ByVal graphicsHeight As Integer, ByVal leftX As Single, ByVal rightX As Single, ByVal topY As Single, ByVal bottomY As Single)

            Dim tempRectWP As System.Drawing.RectangleF     'workplane rectangle
            Dim tempSingle As Single                        'shift value to center graph

            Try

                ' Resetting first keeps repeated calls from compounding earlier scales and shifts.
                tempGraphicsObject.ResetTransform()

                tempRectWP = tempGraphicsObject.ClipBounds

                'THIS CODE RIGHT HERE DETERMINES SCALE
                tempGraphicsObject.ScaleTransform(graphicsWidth / (rightX - leftX), graphicsHeight / (bottomY - topY))
                tempGraphicsObject.TranslateTransform(tempSingle, 0)

            Catch ex As Exception
                ' A transform failure is shown to the user and the whole form is closed.
                MsgBox(ex.Message, MsgBoxStyle.OkOnly, Me.Text)
                Me.Close()
            End Try

        End Sub

        ''' <summary>
        ''' left and top are passed ByVal, so the adjustments below are local. The text is drawn at
        ''' y = 0, shifted right by half its measured width, using right-to-left layout.
        ''' </summary>
        Private Sub MeasureStringSizeFFormatInts(ByRef objGraphicsGraphDisplay As Graphics, ByVal str As String, ByVal left As Single, ByVal top As Single)
            top = 0
            Dim drawString As String = str

            Dim drawFont As New Font(Me.Font.Name, Me.Font.Size)
            ' The 100 by 200 layout box limits the area in which the string is measured.
            Dim drawSize As New SizeF(100, 200)
            Dim drawFormat As New StringFormat
            drawFormat.FormatFlags = StringFormatFlags.DirectionRightToLeft
            Dim charsFitted As Integer
            Dim linesFilled As Integer
            Dim sizeOfStr As New SizeF

            sizeOfStr = objGraphicsGraphDisplay.MeasureString(drawString, drawFont, drawSize, drawFormat, charsFitted, linesFilled)

            left = left + (sizeOfStr.Width / 2)
            objGraphicsGraphDisplay.DrawString(drawString, drawFont, Brushes.Black, left, top, drawFormat)
            drawFont.Dispose()
            drawFormat.Dispose()
        End Sub

        ''' <summary>
        ''' Builds a square world area around the origin, large enough for the profile's extreme
        ''' points plus a margin, then widens the x range.
        ''' </summary>
        Public Sub AdjustScale()
            ScaleHeight_CamProfileDisplay = 0
            ScaleWidth_CamProfileDisplay = 0

            Me.objGraphicsCamProfile.Clear(Color.White)

            'X
            Dim zMaxX As Double
            ' The larger magnitude is doubled because the origin sits in the middle, so the full
            ' span covers both sides.
            If System.Math.Abs(maxPX) > System.Math.Abs(maxNX) Then
                zMaxX = 2 * maxPX
            Else
                zMaxX = System.Math.Abs(2 * maxNX)
            End If

            'Y
            Dim zMaxY As Double
            If System.Math.Abs(maxPY) > System.Math.Abs(maxNY) Then
                zMaxY = 2 * maxPY
            Else
                zMaxY = System.Math.Abs(2 * maxNY)
            End If

            ' Both axes take the larger span so that the cam profile is not stretched.
            If zMaxX > zMaxY Then
                zMaxY = zMaxX
            Else
                zMaxX = zMaxY
            End If

            zMaxX = zMaxX

            'Then add 20%
            zMaxY = zMaxY + (zMaxY * 0.2)

            ' Example: maxPX = 30, maxNX = -40 and maxPY = 20 give spans of 80 and 40. Both become
            ' 80, the 20% margin makes 96, and x becomes 96 × 1.139072 ≈ 109.35.
            zMaxX = (zMaxY * 113.9072) / 100

            ScaleWidth_CamProfileDisplay = zMaxX
            ScaleHeight_CamProfileDisplay = zMaxY

            ChangeScale(objGraphicsCamProfile, picCamProfileDisplay.Width, picCamProfileDisplay.Height, 0, ScaleWidth_CamProfileDisplay, 0, ScaleHeight_CamProfileDisplay)
            Dim yShift As Single
            Dim xShift As Single

            xShift = zMaxX / 2
            yShift = zMaxY / 2

            ' Moving the origin by half of each span puts point 0,0 at the centre of the picture
            ' box.
            ChangeOrigin(objGraphicsCamProfile, xShift, yShift)

            'draw from bitmap image to the graph
            Using tempDisplayGraphics As Graphics = Me.picCamProfileDisplay.CreateGraphics
                ' Copies whatever the bitmap currently holds to the screen. Right after the Clear
                ' above, that is a white image.
                tempDisplayGraphics.DrawImage(objBitmapCamProfile, 0, 0)
            End Using
        End Sub

        ''' <summary>
        ''' The x axis is fixed to 0..360 and padded by 10%, giving 396. The y span is twice the
        ''' larger extreme plus 50%, so maxPY_Graph = 5 and maxNY_Graph = -3 give 15.
        ''' </summary>
        Public Sub AdjustGraphScale()

            Try
                maxPX_Graph = 360
                maxNX_Graph = 0
                Dim zMaxMGX As Single
                Dim zMaxM2GX As Single
                If Math.Abs(maxPX_Graph) > Math.Abs(maxNX_Graph) Then
                    zMaxM2GX = maxPX_Graph
                Else
                    zMaxM2GX = Math.Abs(maxNX_Graph)
                End If

                Dim zMaxMGY As Single
                Dim zMaxM2GY As Single
                If Math.Abs(maxPY_Graph) > Math.Abs(maxNY_Graph) Then
                    zMaxM2GY = (2 * maxPY_Graph)  '  The maxPY_Graph discribes the half distance so mult by 2 to give the full distance
                Else
                    zMaxM2GY = Math.Abs(2 * maxNY_Graph)
                End If

                zMaxMGX = zMaxM2GX + (zMaxM2GX * 0.1)
                zMaxMGY = zMaxM2GY + (zMaxM2GY * 0.5)

                ScaleWidth_GraphDisplay = zMaxMGX
                ScaleHeight_GraphDisplay = zMaxMGY

                ' A zero extent falls back to the pixel size so that ChangeScale never receives an
                ' empty range.
                If ScaleHeight_GraphDisplay = 0 Then ScaleHeight_GraphDisplay = Me.picGraphDisplay.Height
                If ScaleWidth_GraphDisplay = 0 Then ScaleWidth_GraphDisplay = Me.picGraphDisplay.Width

                ChangeScale(objGraphicsGraphDisplay, picGraphDisplay.Width, picGraphDisplay.Height, 0, ScaleWidth_GraphDisplay, 0, ScaleHeight_GraphDisplay)
                Dim yShift As Single
                Dim xShift As Single

                ' The origin sits 2.5% in from the left (9.9 for a span of 396) and halfway down,
                ' so positive and negative values share the height.
                xShift = ScaleWidth_GraphDisplay * 0.025
                yShift = ScaleHeight_GraphDisplay / 2

                ChangeOrigin(objGraphicsGraphDisplay, xShift, yShift)

                ' Seg0_X records the origin's x offset in world units.
                Seg0_X = Convert.ToSingle(xShift)

                'draw from bitmap image to the graph
                Using tempDisplayGraphics As Graphics = Me.picGraphDisplay.CreateGraphics
                    tempDisplayGraphics.DrawImage(objBitmapGraphDisplay, 0, 0)
                End Using

                'TEST LABELS GRAPH

                ChangeScale(Me.objGraphicsTestLabels, Me.testPBox.Width, Me.testPBox.Height, 0, ScaleWidth_GraphDisplay, 0, Me.testPBox.Height)

                xShift = ScaleWidth_GraphDisplay * 0.025
                yShift = 0

                ' The same x offset keeps the labels aligned with the graph above them.
                ChangeOrigin(Me.objGraphicsTestLabels, xShift, 0)

                Using tempDisplayGraphics As Graphics = Me.testPBox.CreateGraphics
                    tempDisplayGraphics.DrawImage(objBitmapTestLabels, 0, 0)
                End Using

            Catch ex As Exception
                MsgBox(ex.Message)
            End Try

        End Sub

        ''' <summary>
        ''' Draws into the bitmap using the transform and scale values set by AdjustScale, which
        ''' must run first.
        ''' </summary>
        Public Sub DrawCamProfile()

            Me.objGraphicsCamProfile.Clear(Color.White)

            'LINE PENS

            generalPen.Width = ScaleWidth_CamProfileDisplay * (0.001)

            'guide Lines
            generalPen.Color = Color.Black
            ' The pen width set above is 0.1% of the world width, so lines keep a similar
            ' on-screen thickness at any zoom. The two axes run through the origin across the full
            ' scale extents.
            generalPen.DashStyle = Drawing2D.DashStyle.Solid
            Me.objGraphicsCamProfile.DrawLine(generalPen, -ScaleWidth_CamProfileDisplay, 0, ScaleWidth_CamProfileDisplay, 0)
            Me.objGraphicsCamProfile.DrawLine(generalPen, 0, -ScaleHeight_CamProfileDisplay, 0, ScaleHeight_CamProfileDisplay)

            'Blue Bearing circle Path
            Dim TempPitchRadius As Single
            ' Example: a pitch radius of 0.05 and a follower radius of 0.01 give a circle of
            ' radius 40 centred on the origin.
            TempPitchRadius = (Cam.PitchRadius - Cam.FollowerRadius) * 1000
            Me.objGraphicsCamProfile.DrawArc(Drawing.Pens.Blue, -Convert.ToSingle(TempPitchRadius), -Convert.ToSingle(TempPitchRadius), Convert.ToSingle((TempPitchRadius * 2)), Convert.ToSingle((TempPitchRadius * 2)), 0, 360)

            'drawing the line SEGMENT OF A PROFILE
            'it starts from i=0
            'while i < accumulates by this time 14 points in all three values so that makes 13 lines. i dont want to register 0-0 again as a line
            Dim tempVariable As Integer
            ' Joins consecutive points, which gives pointArrayCounter - 1 segments. X is negated,
            ' mirroring the profile about the vertical axis. With fewer than two points the loop
            ' draws nothing.
            For tempVariable = 0 To (pointArrayCounter - 2)
                Me.objGraphicsCamProfile.DrawLine(System.Drawing.Pens.Red, -Convert.ToSingle(pointArray(tempVariable).X_Coordinate), Convert.ToSingle(pointArray(tempVariable).Y_Coordinate), -Convert.ToSingle(pointArray(tempVariable + 1).X_Coordinate), Convert.ToSingle(pointArray(tempVariable + 1).Y_Coordinate))
            Next

            ' These three radial lines mark the ends of segment 1, segment 2 and the last point.
            ' CInt rounds their endpoints to whole world units. They need pointArrayCounter of at
            ' least 1.
            Me.objGraphicsCamProfile.DrawLine(System.Drawing.Pens.Red, 0, 0, CInt(-(pointArray(Seg1_LastPoint)).X_Coordinate), CInt(pointArray(Seg1_LastPoint).Y_Coordinate))
            Me.objGraphicsCamProfile.DrawLine(System.Drawing.Pens.Red, 0, 0, CInt(-(pointArray(Seg2_LastPoint)).X_Coordinate), CInt(pointArray(Seg2_LastPoint).Y_Coordinate))
            Me.objGraphicsCamProfile.DrawLine(System.Drawing.Pens.Red, 0, 0, CInt(-(pointArray(pointArrayCounter - 1)).X_Coordinate), CInt(pointArray(pointArrayCounter - 1).Y_Coordinate))

            ' The angle labels are separate controls placed over the picture box in form
            ' coordinates, unaffected by the graphics transform.
            Me.lblStartAngle.Text = 0

            ' "0" goes just right of the box's horizontal centre, 10 px plus a quarter of the
            ' label height from the top.
            Me.lblStartAngle.Left = Me.picCamProfileDisplay.Left + ((Me.picCamProfileDisplay.Width / 2) + Me.lblStartAngle.Width / 4)
            Me.lblStartAngle.Top = (10) + (Me.lblStartAngle.Height / 4)

            Me.lblAngle1.Text = 90

            ' "90" goes near the left edge of the box, slightly below its vertical middle.
            Me.lblAngle1.Top = (Me.picCamProfileDisplay.Height / 2) + (Me.lblAngle1.Height / 4)
            Me.lblAngle1.Left = Me.picCamProfileDisplay.Left + (Me.lblAngle1.Width / 4)

            'draw from bitmap image to the graph
            Using tempDisplayGraphics As Graphics = Me.picCamProfileDisplay.CreateGraphics
                ' Copies the finished bitmap to the visible picture box.
                tempDisplayGraphics.DrawImage(objBitmapCamProfile, 0, 0)
            End Using

        End Sub

    End Class
End Namespace
