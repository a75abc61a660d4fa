' Turns text typed into the shaft form's section, support and load grids into stored model values,
' checking most of them against the section's size first. Each Let...Parameters procedure attaches
' to the running Solid Edge application, parses the cell text with the active document's
' UnitsOfMeasure and picks the field to set from the cell or item type. The validate_ functions
' compare a candidate value with the section's Length, Diameter or other fields already held in
' mShaft. Some accepted values also reset dependent fields, so the order in which cells are edited
' changes the outcome. setDefaultValuesForSections seeds feature fields from a section's length
' and diameter, and the last helpers sum lengths and axial forces or zero the computed results.
Option Strict Off
Option Explicit On
Imports Shaft.modRegionalSettings

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Stores one edited keyway cell of a section; cellID picks the field (4 width, 5 depth, 6
    ''' length, 7 distance from edge), and a rejected value leaves every field as it was.
    ''' </summary>
    Private Sub LetKeywayParameters(ByVal sectionNumber As Short, ByVal cellID As Object, ByVal strCell As Object)
        ' An error, such as text that is no length, goes to LetShaftParameters, which reports it.
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oApp As SolidEdge.Framework.Interop.Application
        ' GetObject with an empty path attaches to an already running Solid Edge instance and
        ' raises an error if there is none; this procedure has no handler, so that error also
        ' reaches the caller.
        oApp = GetObject(, "SolidEdge.Application")
        oDoc = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        Dim test As Object
        Dim keywayNewLengthext As Double
        Dim distEdgeNew As Double
        Select Case CInt(cellID)
            Case 4
                test = (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))
                ' A width at or above the section length is dropped silently, before the diameter
                ' check runs.
                If test >= mShaft.Item(sectionNumber).Length Then Exit Select
                If validate_KeywayWidth(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then
                    ' A new width also rebuilds the keyway around it: length 5% longer, centred in
                    ' the section. For section length 100 and width 10, the length becomes 10.5
                    ' and the distance from edge (100 - 10.5) * 0.5 = 44.75; 10 < 10.5 and 10.5 +
                    ' 44.75 = 55.25 < 100, so all three fields are stored.
                    keywayNewLengthext = (test * 1.05)
                    distEdgeNew = (mShaft.Item(sectionNumber).Length - keywayNewLengthext) * 0.5
                    If CDbl(test) < keywayNewLengthext And (keywayNewLengthext + distEdgeNew) < mShaft.Item(sectionNumber).Length Then
                        mShaft.Item(sectionNumber).KeywayWidth = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
                        mShaft.Item(sectionNumber).KeywayLength = keywayNewLengthext
                        mShaft.Item(sectionNumber).DistanceFromEdge = distEdgeNew
                    End If
                End If
            Case 5
                ' Depth is only checked against the diameter, not against the keyway width or
                ' length.
                If validate_KeywayDepth(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then
                    mShaft.Item(sectionNumber).KeywayDepth = (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))
                End If
            Case 6
                ' The new length is stored only if the current distance from edge plus it stays
                ' below the section length; the width check below runs whether or not it was
                ' stored.
                If validate_KeywayLength(sectionNumber, mShaft.Item(sectionNumber).DistanceFromEdge, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).KeywayLength = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
                ' When the width is no longer below the keyway length it falls back to half the
                ' length, and if that is still not below the diameter, to a quarter of the
                ' diameter. For keyway length 8, width 12 and diameter 20: 12 is not below 8, so
                ' the width becomes 4, which is below 20 and is kept.
                If Not validate_KeywayWidthLength(sectionNumber, mShaft.Item(sectionNumber).KeywayWidth) Then
                    mShaft.Item(sectionNumber).KeywayWidth = mShaft.Item(sectionNumber).KeywayLength * 0.5
                    If Not validate_KeywayWidth(sectionNumber, mShaft.Item(sectionNumber).KeywayWidth) Then
                        mShaft.Item(sectionNumber).KeywayWidth = mShaft.Item(sectionNumber).Diameter * 0.25
                    End If
                End If
            Case 7
                ' The edited cell here is the distance from edge, passed together with the stored
                ' keyway length; validate_KeywayLength only sums its two arguments, so the sum
                ' must stay below the section length.
                If validate_KeywayLength(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell)), (mShaft.Item(sectionNumber).KeywayLength)) Then
                    mShaft.Item(sectionNumber).DistanceFromEdge = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
                End If
        End Select
        ' Drops this procedure's references to the Solid Edge document and application once the
        ' model has been updated.
        oDoc = Nothing
        oApp = Nothing
    End Sub
    ''' <summary>
    ''' Stores one edited locknut-groove cell; cellID 4 to 9 selects groove width, groove depth,
    ''' active groove length, radius, active length or thread length.
    ''' </summary>
    Private Sub LetLocknutParameters(ByVal sectionNumber As Short, ByVal cellID As Object, ByVal strCell As Object)
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oApp As SolidEdge.Framework.Interop.Application
        oApp = GetObject(, "SolidEdge.Application")
        oDoc = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        Select Case CInt(cellID)
            Case 4
                If validate_LocknutGrooveWidth(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).GrooveWidth = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
            Case 5
                If validate_LocknutGrooveDepth(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).GrooveDepth = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
                ' After a depth change the radius must stay at or above the groove depth, so a
                ' smaller radius is raised to equal the depth; this runs even when the new depth
                ' was rejected.
                If Not validate_LocknutRadius(sectionNumber, (mShaft.Item(sectionNumber).Radius)) Then mShaft.Item(sectionNumber).Radius = mShaft.Item(sectionNumber).GrooveDepth
            Case 6
                If validate_LocknutActiveGrooveLength(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then
                    mShaft.Item(sectionNumber).ActiveGrooveLength = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
                    ' Active length is kept as the section length minus the active groove length,
                    ' and a thread longer than the new groove length is cut to 90% of it. For
                    ' length 50, groove length 20 and thread 25, the active length becomes 30 and
                    ' the thread 18.
                    mShaft.Item(sectionNumber).ActiveLength = mShaft.Item(sectionNumber).Length - mShaft.Item(sectionNumber).ActiveGrooveLength
                    If mShaft.Item(sectionNumber).ActiveGrooveLength < mShaft.Item(sectionNumber).ThreadLength Then mShaft.Item(sectionNumber).ThreadLength = mShaft.Item(sectionNumber).ActiveGrooveLength * 0.9
                End If
            Case 7
                If validate_LocknutRadius(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).Radius = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
            Case 8
                ' validate_LocknutActiveLength accepts only a value exactly equal to Length -
                ' ActiveGrooveLength, so this cell can only re-enter the value that case 6 already
                ' derived.
                If validate_LocknutActiveLength(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).ActiveLength = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
            Case 9
                If validate_LocknutThreadLength(sectionNumber, (oDoc.UnitsOfMeasure.ParseUnit(1, strCell))) Then mShaft.Item(sectionNumber).ThreadLength = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)
        End Select
        oDoc = Nothing
        oApp = Nothing
    End Sub
    ''' <summary>
    ''' Stores the second cone diameter without any range check, whatever the cell text parses to.
    ''' </summary>
    Private Sub LetConeParameters(ByVal sectionNumber As Short, ByVal cellID As Object, ByVal strCell As Object)
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oApp As SolidEdge.Framework.Interop.Application
        oApp = GetObject(, "SolidEdge.Application")
        oDoc = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        mShaft.Item(sectionNumber).SecondConeDiameter = oDoc.UnitsOfMeasure.ParseUnit(1, strCell)

        oDoc = Nothing
        oApp = Nothing
    End Sub
    ''' <summary>
    ''' Applies one edit from the supports grid; the cell's item type, read into type, chooses the
    ''' action, and any runtime error jumps to ErrHandler.
    ''' </summary>
    Private Sub LetSupportParameters(ByVal hItem As Object, ByVal hColumn As Object, ByVal supportNumber As Short)
        On Error GoTo ErrHandler
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oApp As SolidEdge.Framework.Interop.Application
        oApp = GetObject(, "SolidEdge.Application")
        oDoc = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Dim valueSet, symbolSet, type, order As Object
        ' GetItem fills valueSet, symbolSet, type and order for the clicked cell; symbolSet(order)
        ' is used as a number below, and in case 3 symbolSet itself is parsed as text.
        SELSupports.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, valueSet, Nothing, symbolSet, Nothing, type, Nothing, Nothing, Nothing, Nothing, Nothing, order)

        Select Case CInt(type)
            Case 1
                ' Item type 1 rebuilds the supports list for the chosen support and remembers it
                ' in activeSupport.
                Call buildSupports(symbolSet(order))
                activeSupport = symbolSet(order)
            Case 2
                ' Moving a support to another section resets its distance to 0, because a distance
                ' from the old section may exceed the new section's length; the list is then
                ' re-sorted and rebuilt.
                mShaft.Supports(supportNumber).ElementNumber = symbolSet(order)
                mShaft.Supports(supportNumber).SupportDistance = 0
                mShaft.ArrangeSupportsAscendingOrder()
                Call buildSupports(supportNumber)
            Case 3
                ' A distance larger than the section's length shows errorStringDistance and keeps
                ' the old distance; the supports are re-sorted by position afterwards.
                mShaft.Supports(supportNumber).SupportDistance = validate_distance(mShaft.Supports(supportNumber).ElementNumber, oDoc.UnitsOfMeasure.ParseUnit(1, symbolSet), mShaft.Supports(supportNumber).SupportDistance)
                mShaft.ArrangeSupportsAscendingOrder()
                Call buildSupports(supportNumber)
            Case 4
                ' valueSet 7 marks the support axially rigid, 3 clears the flag, and any other
                ' value leaves it; CheckSupportsAxiallyRigid is then called for this support in
                ' every case.
                If CInt(valueSet) = 7 Then
                    mShaft.Supports(supportNumber).AxiallyRigid = True
                ElseIf CInt(valueSet) = 3 Then
                    mShaft.Supports(supportNumber).AxiallyRigid = False
                End If
                mShaft.CheckSupportsAxiallyRigid(supportNumber)
        End Select

        oDoc = Nothing
        oApp = Nothing
        Exit Sub
ErrHandler:
        ' After reporting the error, buildSupports is called with the same number, as the type 2
        ' and 3 paths do on success.
        MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        Call buildSupports(supportNumber)
    End Sub
    ''' <summary>
    ''' Applies one edit from the loads grid; unlike the supports version it always reads column 1
    ''' of the row and does not rebuild any list itself.
    ''' </summary>
    Private Sub LetLoadParameters(ByVal hItem As Object, ByVal hColumn As Object, ByVal loadNumber As Short)
        On Error GoTo ErrHandler
        Dim oDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim oApp As SolidEdge.Framework.Interop.Application
        oApp = GetObject(, "SolidEdge.Application")
        oDoc = CType(oApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

        Dim valueSet, symbolSet, type, order As Object
        SELLoads.GetItem(hItem, 1, SELVColFmtMask.SELVColFmtCellItemType, valueSet, Nothing, symbolSet, Nothing, type, Nothing, Nothing, Nothing, Nothing, Nothing, order)

        Select Case CInt(type)
            Case 1
                activeLoad = symbolSet(order)
            Case 2
                ' As with supports, a load moved to another section has its distance reset to 0
                ' before the loads are re-sorted.
                mShaft.Loads(loadNumber).ElementNumber = symbolSet(order)
                mShaft.Loads(loadNumber).loadDistance = 0
                mShaft.ArrangeLoadsAscendingOrder()
            Case 3
                mShaft.Loads(loadNumber).loadDistance = validate_distance(mShaft.Loads(loadNumber).ElementNumber, oDoc.UnitsOfMeasure.ParseUnit(1, symbolSet), mShaft.Loads(loadNumber).loadDistance)
                mShaft.ArrangeLoadsAscendingOrder()
            Case 4
                ' Forces use ParseUnit with unit type 26 and torque uses 59, while both bending
                ' moments go through GetDecimalValue with strUnit_Nm and their current value
                ' instead.
                mShaft.Loads(loadNumber).RadialForce_XYPlane = oDoc.UnitsOfMeasure.ParseUnit(26, symbolSet)
            Case 5
                mShaft.Loads(loadNumber).RadialForce_XZPlane = oDoc.UnitsOfMeasure.ParseUnit(26, symbolSet)
            Case 6
                mShaft.Loads(loadNumber).BendingMoment_XYPlane = GetDecimalValue(mShaft.Loads(loadNumber).BendingMoment_XYPlane, symbolSet, strUnit_Nm)
            Case 7
                mShaft.Loads(loadNumber).BendingMoment_XZPlane = GetDecimalValue(mShaft.Loads(loadNumber).BendingMoment_XZPlane, symbolSet, strUnit_Nm)
            Case 8
                mShaft.Loads(loadNumber).AxialForce = oDoc.UnitsOfMeasure.ParseUnit(26, symbolSet)
            Case 9
                mShaft.Loads(loadNumber).Torque = oDoc.UnitsOfMeasure.ParseUnit(59, symbolSet)
        End Select

        oDoc = Nothing
        oApp = Nothing
        Exit Sub
ErrHandler:
        ' The caller lists the loads again, so the list shows the values kept.
        MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
    End Sub
    ''' <summary>
    ''' Returns the new distance if it does not exceed the section's length, else warns and returns
    ''' the old one; a distance equal to the length is accepted, and negative values are not
    ''' checked.
    ''' </summary>
    Private Function validate_distance(ByVal sectionNumber As Short, ByVal newdistance As Object, ByVal oldDistance As Double) As Double
        If newdistance > mShaft.Item(sectionNumber).Length Then
            MsgBox(errorStringDistance, MsgBoxStyle.Exclamation, ComponentTitle)
            Return oldDistance
        Else
            Return newdistance
        End If
    End Function
    Private Function validate_RingGrooveDiameter(ByVal sectionNumber As Short, ByVal newGrooveDiameter As Double) As Boolean
        Try
            Dim diameter As Double
            diameter = mShaft.Item(sectionNumber).Diameter
            ' Accepts a groove diameter from 15% of the shaft diameter up to, but not including,
            ' the diameter; for diameter 40 that is 6 <= value < 40.
            If (0.15 * diameter) <= newGrooveDiameter And newGrooveDiameter < diameter Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Keeps LengthN + GrooveWidth + ActiveLength equal to the section length by recomputing
    ''' ActiveLength; for length 100, LengthN 15 and groove width 15, ActiveLength becomes 70.
    ''' </summary>
    Private Function validate_RingGrooveParameters(ByVal sectionNumber As Short, ByVal newLengthN As Double, ByVal newGrooveWidth As Double, ByVal newActiveLength As Double) As Short
        Try
            Dim length As Double
            length = mShaft.Item(sectionNumber).Length
            If Not ((newLengthN) + (newGrooveWidth) + (newActiveLength) = length) Then
                mShaft.Item(sectionNumber).ActiveLength = length - (newLengthN + newGrooveWidth)
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_MN(ByVal sectionNumber As Short, ByVal newGrooveWidth As Double, ByVal newLengthN As Double) As Boolean
        Try
            Dim length As Double
            length = mShaft.Item(sectionNumber).Length
            ' True only when groove width plus LengthN leaves some length over; for length 100, 50
            ' + 50 fails while 50 + 49 passes.
            If newGrooveWidth + newLengthN < length Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Declared without a return type, so the result is an Object holding True or False, or Nothing
    ''' if an exception is caught; callers use it directly in If, where Nothing counts as False.
    ''' </summary>
    Private Function validate_KeywayLength(ByVal sectionNumber As Short, ByVal newDistFromEdge As Double, ByVal newKeywayLength As Double)
        Try
            Dim length As Double
            length = mShaft.Item(sectionNumber).Length

            If newDistFromEdge + newKeywayLength < length Then
                Return True
            Else : Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_KeywayDepth(ByVal sectionNumber As Short, ByVal newKeywayDepth As Double) As Boolean
        Try
            ' Depth is compared with the full diameter, so any depth below the diameter passes.
            If newKeywayDepth < mShaft.Item(sectionNumber).Diameter Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_KeywayWidth(ByVal sectionNumber As Short, ByVal newKeywayWidth As Double) As Boolean
        Try
            If newKeywayWidth < mShaft.Item(sectionNumber).Diameter Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_KeywayWidthLength(ByVal sectionNumber As Short, ByVal newKeywayWidth As Double) As Boolean
        Try
            ' Compares with the stored KeywayLength, so the keyway length must be set before the
            ' width is checked.
            If newKeywayWidth < mShaft.Item(sectionNumber).KeywayLength Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutActiveGrooveLength(ByVal sectionNumber As Short, ByVal newActiveGrooveLength As Double) As Boolean
        Try
            ' On an exception these Boolean validators fall out of the Catch and return False, the
            ' default, so the value is rejected.
            If newActiveGrooveLength < mShaft.Item(sectionNumber).Length Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutActiveLength(ByVal sectionNumber As Short, ByVal newActiveLength As Double) As Boolean
        Try
            Dim compareLength As Double
            compareLength = mShaft.Item(sectionNumber).Length - mShaft.Item(sectionNumber).ActiveGrooveLength
            ' Exact Double comparison; a value that differs from Length - ActiveGrooveLength only
            ' by rounding is rejected.
            If newActiveLength = compareLength Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutGrooveWidth(ByVal sectionNumber As Short, ByVal newGrooveWidth As Double) As Boolean
        Try
            If newGrooveWidth < mShaft.Item(sectionNumber).Diameter Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutGrooveDepth(ByVal sectionNumber As Short, ByVal newGrooveDepth As Double) As Boolean
        Try
            If newGrooveDepth < mShaft.Item(sectionNumber).Diameter Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutThreadLength(ByVal sectionNumber As Short, ByVal newThreadLength As Double) As Boolean
        Try
            ' The thread must be strictly shorter than the active groove length, the same limit
            ' that case 6 of LetLocknutParameters enforces by cutting it to 90%.
            If newThreadLength < mShaft.Item(sectionNumber).ActiveGrooveLength Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    Private Function validate_LocknutRadius(ByVal sectionNumber As Short, ByVal newRadius As Double) As Boolean
        Try
            ' The radius may not be below the groove depth; equal values pass, which is why
            ' setting Radius = GrooveDepth satisfies it.
            If newRadius >= mShaft.Item(sectionNumber).GrooveDepth Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Seeds a section's feature fields from its Length and Diameter, so those two must be set
    ''' before this runs; a simple section gets nothing.
    ''' </summary>
    Private Sub setDefaultValuesForSections(ByVal sectionNumber As Short)
        Try
            With mShaft
                Select Case .Item(sectionNumber).SectionType
                    Case ShaftsSections.SectionTypes.shaftRingGroove
                        ' For length 100 and diameter 40: LengthN 15, groove width 15, groove
                        ' diameter 36.8 and active length 100 - 30 = 70.
                        .Item(sectionNumber).LengthN = .Item(sectionNumber).Length * 0.15
                        .Item(sectionNumber).GrooveWidth = .Item(sectionNumber).Length * 0.15
                        .Item(sectionNumber).GrooveDiameter = .Item(sectionNumber).Diameter * 0.92
                        .Item(sectionNumber).ActiveLength = .Item(sectionNumber).Length - (.Item(sectionNumber).LengthN + .Item(sectionNumber).GrooveWidth)
                    Case ShaftsSections.SectionTypes.shaftKeyway
                        .Item(sectionNumber).KeywayWidth = .Item(sectionNumber).Diameter * 0.25
                        .Item(sectionNumber).KeywayDepth = .Item(sectionNumber).Diameter * 0.3
                        ' For diameter 40 and length 100: width 10, depth 12, keyway length 25,
                        ' distance from edge 2.5. On a short section, length 20 and diameter 100,
                        ' the keyway length 5 is below width 25, so the width becomes 3.75.
                        .Item(sectionNumber).KeywayLength = .Item(sectionNumber).Length * 0.25
                        If .Item(sectionNumber).KeywayLength < .Item(sectionNumber).KeywayWidth Then
                            .Item(sectionNumber).KeywayWidth = .Item(sectionNumber).KeywayLength * 0.75
                        End If
                        .Item(sectionNumber).DistanceFromEdge = .Item(sectionNumber).KeywayLength * 0.1
                    Case ShaftsSections.SectionTypes.shaftLocknutGroove
                        .Item(sectionNumber).GrooveWidth = .Item(sectionNumber).Diameter * 0.25
                        .Item(sectionNumber).GrooveDepth = .Item(sectionNumber).Diameter * 0.3
                        ' For diameter 40 and length 100: groove width 10, depth 12, active groove
                        ' length 40, radius 12, active length 60 and thread 30, which already
                        ' satisfy validate_LocknutRadius and validate_LocknutThreadLength.
                        .Item(sectionNumber).ActiveGrooveLength = .Item(sectionNumber).Length * 0.4
                        .Item(sectionNumber).Radius = .Item(sectionNumber).GrooveDepth
                        .Item(sectionNumber).ActiveLength = .Item(sectionNumber).Length - .Item(sectionNumber).ActiveGrooveLength
                        .Item(sectionNumber).ThreadLength = .Item(sectionNumber).Length * 0.3
                    Case ShaftsSections.SectionTypes.shaftCone
                        .Item(sectionNumber).SecondConeDiameter = .Item(sectionNumber).Diameter * 1.2
                    Case ShaftsSections.SectionTypes.shaftSimple
                End Select
            End With
        Catch ex As Exception
        End Try
    End Sub
    Private Sub displayFeatureImage(ByVal sectionNumber As Short)
        Try
            Dim sType As Short
            ' The SectionType value is used directly as the ImageList1 index, so the enum's order
            ' must match the image order; a bad index is swallowed and the previous image stays.
            sType = mShaft(sectionNumber).SectionType
            imageSectionType.Image = ImageList1.Images.Item(sType)
        Catch ex As Exception
        End Try
    End Sub
    Private Function calculateShaftLength() As Double
        Try
            Dim lengthValue As Double = 0
            Dim index As Short

            ' Sections are indexed from 1 to Count; with no sections, or after an exception, the
            ' result is 0.
            For index = 1 To mShaft.Count
                lengthValue = lengthValue + mShaft(index).Length
            Next index

            Return lengthValue
        Catch ex As Exception
        End Try
    End Function
    Public Function calculateTotAxialForce() As Double
        Try
            Dim forceValue As Double = 0
            Dim index As Short

            ' Loads are summed with their signs, so opposing axial forces cancel; with no loads
            ' the total is 0.
            For index = 1 To mShaft.LoadCount
                forceValue = forceValue + mShaft.Loads(index).AxialForce
            Next index

            Return forceValue
        Catch ex As Exception
        End Try
    End Function
    Private Sub clearOutputData()
        Try
            Dim index As Short
            Dim lCount As Short
            Dim sCount As Short

            ' The counts are read once before the loops; only computed results (deflections,
            ' rotations and reactions) are zeroed, while inputs such as forces and distances are
            ' kept.
            lCount = mShaft.LoadCount
            sCount = mShaft.SupportCount

            For index = 1 To lCount
                mShaft.Loads(index).Deflection_XYPlane = 0
                mShaft.Loads(index).Deflection_XZPlane = 0
                mShaft.Loads(index).Rotation_XYPlane = 0
                mShaft.Loads(index).Rotation_XZPlane = 0
            Next index

            For index = 1 To sCount
                mShaft.Supports(index).Reaction_XYPlane = 0
                mShaft.Supports(index).Reaction_XZPlane = 0
                mShaft.Supports(index).Rotation_XYPlane = 0
                mShaft.Supports(index).Rotation_XZPlane = 0
            Next index
        Catch ex As Exception
        End Try
    End Sub

End Class
End Namespace
