' Computes shear force, bending moment, rotation and deflection along the shaft in mShaft, in the
' XY and XZ planes and as their combined magnitude. The getForceValue and getMomentValue functions
' work at one axial position. They add up the support reactions and radial loads lying to the left
' of that section, and in the XY plane the shaft's own weight as well.
' MomentRotationDeflectionGraph samples those moments at every position along the scaled shaft
' length. It then steps outward from the first support through getRotationValue and
' getDeflectionValue to fill the shared result arrays. The option buttons decide whether raw force
' or moment is returned, or that value divided by cross-section area or section modulus. Every
' routine has an empty Catch, so a failure returns the function's default value of zero.
Option Strict Off
Option Explicit On
Imports AxSELISTCTRLXLib.AxSelistCtrlX
Imports PriteRa.Structures
Imports SeerCommon
Imports SELISTCTRLXLib

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Returns 1 when every support has its own position and -1 when any two supports share one,
    ''' comparing each pair once with the second index above the first. With zero or one support the
    ''' loops never run and the result is 1; on an exception the result is 0.
    ''' </summary>
    Public Function CheckSupports() As Short
        Try
            Dim SupportErrorFound As Boolean
            Dim NumSupports As Short
            Dim ix As Short
            Dim j As Short
            NumSupports = mShaft.SupportCount
            SupportErrorFound = False
            For ix = 1 To NumSupports
                For j = ix + 1 To NumSupports
                    If SupportDistance_FromFirstElement(ix) = SupportDistance_FromFirstElement(j) Then
                        SupportErrorFound = True
                        ' Exit For leaves only the inner loop, so the outer loop keeps scanning,
                        ' but once the flag is True it cannot be reset.
                        Exit For
                    End If
                Next
            Next
            If SupportErrorFound Then
                CheckSupports = -1
            Else
                CheckSupports = 1
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Gives the left offset that centres the shaft drawing in ScaleWidth_ShaftDrawing. Each
    ''' element is drawn at its length times 1000, divided by 3 and rounded, then times fact.
    ''' Example: elements of 0.06 and 0.03 give 20 and 10; with fact 2 the drawing is 60 wide, so a
    ''' width of 200 yields (200 - 60) / 2 = 70.
    ''' </summary>
    Private Function calculateStartXCoordinate(fact As Double) As Double
        Try
            Dim i As Short
            Dim ShaftLength As Double
            ShaftLength = 0
            For i = 1 To mShaft.Count
                ' Each element is rounded separately, so the drawn total can differ slightly from
                ' rounding the summed length.
                ShaftLength = ShaftLength + Math.Round(mShaft.Item(i).Length * 1000 / 3) * fact
            Next i
            calculateStartXCoordinate = (ScaleWidth_ShaftDrawing - ShaftLength) / 2
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Fills the moment, rotation and deflection arrays for both planes and their sums, one entry
    ''' per scaled unit of shaft length. Moments come straight from getMomentValue_XY/_XZ/_Sum.
    ''' Rotations and deflections are built by stepping from the first support toward both shaft
    ''' ends, so the arrays must be fully sized before any step reads a neighbour.
    ''' </summary>
    Private Sub MomentRotationDeflectionGraph()
        Try
            Dim i As Double
            Dim j As Double
            Dim k As Double
            Dim PreviousRotationValue_XY As Double
            Dim PreviousRotationValue_XZ As Double
            Dim PreviousDeflectionValue_XY As Double
            Dim PreviousDeflectionValue_XZ As Double
            Dim RightStartIndex As Double
            Dim LeftStartIndex As Double
            Dim ShaftLength As Double
            Dim DeviationValue_XY As Double
            Dim DeviationValue_XZ As Double
            Dim LastSupportLocation As Double
            Dim LastSupportIndex As Short
            Dim NumSupports As Short
            Dim NumUniteDistributeLoads As Short
            Dim NumElements As Short

            ShaftLength = calculateShaftLength
            ShaftLength = ShaftLength * 1000
            ' Flooring the scaled length fixes the last array index. Example: a length of 0.1234
            ' scales to 123.4 and becomes 123, so each array holds indices 0 to 123, which is 124
            ' points.
            ShaftLength = Math.Floor(ShaftLength)
            ReDim arrMoment_XY(ShaftLength)
            ReDim arrMoment_XZ(ShaftLength)
            ReDim arrMoment_Sum(ShaftLength)
            ReDim arrRotation_XY(ShaftLength)
            ReDim arrRotation_XZ(ShaftLength)
            ReDim arrRotation_Sum(ShaftLength)
            ReDim arrDeflection_XY(ShaftLength)
            ReDim arrDeflection_XZ(ShaftLength)
            ReDim arrDeflection_Sum(ShaftLength)

            For i = 0 To ShaftLength
                arrMoment_XY(i) = getMomentValue_XY(i)
                arrMoment_XZ(i) = getMomentValue_XZ(i)
                ' getMomentValue_Sum calls both plane functions again, so every point evaluates
                ' each plane twice.
                arrMoment_Sum(i) = getMomentValue_Sum(i)
            Next i

            NumSupports = mShaft.SupportCount
            NumElements = mShaft.Count
            ' Index 1 is used, so both integrations start from the first support despite the
            ' variable name. The rotation seeds are read from Supports(1), so they must be set
            ' before this routine runs.
            LastSupportIndex = 1
            LastSupportLocation = SupportDistance_FromFirstElement(LastSupportIndex)

            ' Math.Round rounds a half to the even neighbour, so a support at 12.5 starts at index
            ' 12 and one at 13.5 at index 14.
            j = Math.Round(LastSupportLocation)
            ' Walks backward from the first support to index 0; j and k move together, so j always
            ' equals k. Each point uses the already filled point at k + 1, and the moments are
            ' negated because the step runs in the negative x direction.
            For k = Math.Round(LastSupportLocation) To 0 Step -1
                If k = Math.Round(LastSupportLocation) Then     ' frst data point considering support position as initial point
                    PreviousRotationValue_XY = mShaft.Supports(1).Rotation_XYPlane
                    arrRotation_XY(j) = PreviousRotationValue_XY
                    PreviousRotationValue_XZ = mShaft.Supports(1).Rotation_XZPlane
                    arrRotation_XZ(j) = PreviousRotationValue_XZ
                Else
                    arrRotation_XY(j) = getRotationValue(k, -arrMoment_XY(k + 1), -arrMoment_XY(k), arrRotation_XY(k + 1))
                    arrRotation_XZ(j) = getRotationValue(k, -arrMoment_XZ(k + 1), -arrMoment_XZ(k), arrRotation_XZ(k + 1))
                End If
                j = j - 1
            Next k

            j = Math.Round(LastSupportLocation) + 1
            ' Walks forward from one past the first support to the shaft end, each point built
            ' from the point at k - 1. If the first support sits at index 0, the backward loop
            ' above runs only once, for the seed.
            For k = Math.Round(LastSupportLocation) + 1 To ShaftLength
                arrRotation_XY(j) = getRotationValue(k, arrMoment_XY(k - 1), arrMoment_XY(k), arrRotation_XY(k - 1))
                arrRotation_XZ(j) = getRotationValue(k, arrMoment_XZ(k - 1), arrMoment_XZ(k), arrRotation_XZ(k - 1))
                j = j + 1
            Next k


            ' Stores the rotation found at the last support back into that support, read at its
            ' rounded position; that position has to lie within 0..ShaftLength.
            mShaft.Supports(NumSupports).Rotation_XYPlane = arrRotation_XY(Math.Round(SupportDistance_FromFirstElement(NumSupports)))
            mShaft.Supports(NumSupports).Rotation_XZPlane = arrRotation_XZ(Math.Round(SupportDistance_FromFirstElement(NumSupports)))

            '---------------------Deflection value from 0 to Support(no. of supports) distance --------------------------------------------
            PreviousDeflectionValue_XY = 0
            ' Deflection is zero at the first support and serves as the starting value for both
            ' directions.
            PreviousDeflectionValue_XZ = 0

            LastSupportLocation = SupportDistance_FromFirstElement(LastSupportIndex)
            j = Math.Round(LastSupportLocation)
            ' Same backward walk as for rotation, integrating negated rotations from the point at
            ' k + 1 toward index 0.
            For k = Math.Round(LastSupportLocation) To 0 Step -1
                If k = Math.Round(LastSupportLocation) Then ' frst data point considering support position as initial point
                    arrDeflection_XY(j) = PreviousDeflectionValue_XY
                    arrDeflection_XZ(j) = PreviousDeflectionValue_XY
                Else
                    arrDeflection_XY(j) = getDeflectionValue(k, -arrRotation_XY(k + 1), -arrRotation_XY(k), arrDeflection_XY(k + 1))
                    arrDeflection_XZ(j) = getDeflectionValue(k, -arrRotation_XZ(k + 1), -arrRotation_XZ(k), arrDeflection_XZ(k + 1))
                End If
                j = j - 1
            Next k
            '----------------------------------------------------------------------------------------
            '----------------------Deflection value from Support(no. of supports) to End --------------------------------------------
            j = Math.Round(LastSupportLocation + 1)
            ' Forward walk to the shaft end. At the rounded position of the last support the
            ' deflection is forced to zero, and the points after it restart from that zero because
            ' each uses the point at k - 1.
            For k = Math.Round(LastSupportLocation + 1) To ShaftLength
                If k = Math.Round(SupportDistance_FromFirstElement(NumSupports)) Then ' last data point considering support position as final point
                    arrDeflection_XY(j) = PreviousDeflectionValue_XZ
                    arrDeflection_XZ(j) = PreviousDeflectionValue_XZ
                Else
                    arrDeflection_XY(j) = getDeflectionValue(k, arrRotation_XY(k - 1), arrRotation_XY(k), arrDeflection_XY(k - 1))
                    arrDeflection_XZ(j) = getDeflectionValue(k, arrRotation_XZ(k - 1), arrRotation_XZ(k), arrDeflection_XZ(k - 1))
                End If
                j = j + 1
            Next k

            '----------------------------------------------------------------------------------------
            '---------------------Diviation curve correction--------------------------------------------------------
            If Math.Round(SupportDistance_FromFirstElement(NumSupports) - SupportDistance_FromFirstElement(1)) > 6 Then
                ' The two small-position branches clamp the start index so it never goes below 0
                ' or 1 when the last support lies within the first 6 units.
                If SupportDistance_FromFirstElement(NumSupports) <= 1 Then
                    j = 0
                ElseIf (SupportDistance_FromFirstElement(NumSupports) <= 6 And SupportDistance_FromFirstElement(NumSupports) > 1) Then
                    j = 1
                Else
                    j = Math.Round(SupportDistance_FromFirstElement(NumSupports)) - 6
                End If
                ' A sixth of the deflection at the start point is removed at each step, so six
                ' steps bring it to zero at the last support. Example: last support at 50 gives j
                ' = 44; a deflection of -0.3 there gives a step of -0.05, so index 45 holds -0.25
                ' and index 50 holds 0.
                DeviationValue_XY = arrDeflection_XY(j) / 6
                DeviationValue_XZ = arrDeflection_XZ(j) / 6
                For k = j + 1 To SupportDistance_FromFirstElement(NumSupports)
                    arrDeflection_XY(k) = arrDeflection_XY(k - 1) - DeviationValue_XY
                    arrDeflection_XZ(k) = arrDeflection_XZ(k - 1) - DeviationValue_XZ
                Next
            End If
            '---------------------------------------------------------------------------------------------------------
            For k = 0 To ShaftLength
                ' Combines the two planes as the square root of the sum of squares, so the summed
                ' curves are never negative and carry no sign.
                arrRotation_Sum(k) = (arrRotation_XY(k) ^ 2 + arrRotation_XZ(k) ^ 2) ^ 0.5
                arrDeflection_Sum(k) = (arrDeflection_XY(k) ^ 2 + arrDeflection_XZ(k) ^ 2) ^ 0.5
            Next k

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Returns the shear at axial position X_Force in the XY plane. This is the sum of support
    ''' reactions to the left, minus radial loads to the left, minus the shaft's own weight up to
    ''' the section. With optShear checked, that value is divided by the section area. If neither
    ''' optShear nor optForce is checked, the result is 0.
    ''' </summary>
    Public Function getForceValue_XY(X_Force As Double) As Double
        Try
            Dim ElementCounter As Short
            Dim NumElements As Double
            Dim NumLoads As Double
            Dim NumSupports As Double
            Dim SupportCounter As Short
            Dim LoadCounter As Short
            Dim ForceToLeftSideSupports As Double
            Dim ForceToLeftSideLoads As Double
            Dim ForceToLeftOfSection As Double
            Dim ForceToRightOfSection As Double
            Dim LoadDistance() As Double
            Dim NumUniteDistributeLoads As Short
            Dim arrElementWt As Double()
            Dim ShaftDiameter As Double
            Dim CalculatedShearArea() As Double
            Dim ShaftLength As Double
            Dim DistanceFromStart As Double
            Dim DistanceFromEnd As Double
            Dim SectionDistance As Double
            Dim j As Double
            Dim Temp_double As Double
            Dim UniteWtaftSectionDistance As Double
            Dim j_short As Short
            Dim i As Short
            Dim TempDistance As Double
            Dim SectionWt As Double
            Dim ElementWt As Double
            Dim k As Double

            NumElements = mShaft.Count
            NumLoads = mShaft.LoadCount
            NumSupports = mShaft.SupportCount
            ' Reactions are copied into a 1-based array with index 0 unused; Reaction_XYPlane must
            ' already hold computed values.
            Dim arrSupport_XY(NumSupports) As Double
            For SupportCounter = 1 To NumSupports
                arrSupport_XY(SupportCounter) = mShaft.Supports(SupportCounter).Reaction_XYPlane
            Next SupportCounter

            ReDim arrElementWt(NumElements)

            ' Builds a weight per unit length for each element: calculateSectionWeight over the
            ' whole element, divided by its scaled length. A cone uses the mean of its two
            ' diameters. Example: 0.04 and 0.02 give 40 and 20, so 30 is used.
            For ElementCounter = 1 To NumElements ' calculate weight of each element 
                ShaftDiameter = mShaft.Item(ElementCounter).Diameter * 1000
                If mShaft.Item(ElementCounter).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                    ShaftDiameter = (mShaft.Item(ElementCounter).Diameter * 1000 + mShaft.Item(ElementCounter).SecondConeDiameter * 1000) / 2
                End If
                TempDistance = mShaft.Item(ElementCounter).Length * 1000
                arrElementWt(ElementCounter) = calculateSectionWeight(ShaftDiameter, TempDistance) / TempDistance
            Next ElementCounter

            '++++++++++++++++++++++    calculate force on left element       +++++++++++++++++++++++++++++++++++++++++
            SupportCounter = 1
            ForceToLeftSideSupports = 0
            ' If X_Force lies before support 1, no reaction is counted at all, so support 1 is
            ' taken as the leftmost. Support 1 counts once X_Force reaches its position. Later
            ' supports count only when X_Force is strictly beyond theirs.
            If X_Force < SupportDistance_FromFirstElement(SupportCounter) Then
                ForceToLeftSideSupports = 0
            Else
                ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XY(SupportCounter)
                For SupportCounter = SupportCounter + 1 To NumSupports
                    If X_Force > SupportDistance_FromFirstElement(SupportCounter) Then
                        ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XY(SupportCounter)
                    End If
                Next SupportCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

            ' arrange in ascending order
            j_short = NumLoads
            ' Absolute load positions are the load's offset within its element plus the lengths of
            ' all earlier elements. Example: offset 0.02 on element 3, after elements of 0.1 and
            ' 0.05, gives 20 + 100 + 50 = 170 scaled units. With no loads the array has only index
            ' 0, and no load is counted.
            ReDim LoadDistance(j_short)
            Dim LoadIndex(j_short) As Short
            For LoadCounter = 1 To j_short
                LoadDistance(LoadCounter) = 0
                LoadIndex(LoadCounter) = LoadCounter
                If mShaft.Loads(LoadCounter).ElementNumber = 1 Then
                    LoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                ElseIf mShaft.Loads(LoadCounter).ElementNumber <> 1 Then
                    LoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                    For i = 2 To NumElements
                        If i <= mShaft.Loads(LoadCounter).ElementNumber Then
                            LoadDistance(LoadCounter) = LoadDistance(LoadCounter) + mShaft.Item(i - 1).Length * 1000
                        End If
                    Next i
                End If
            Next LoadCounter
            ' Exchange sort into ascending position. LoadIndex moves with each swap so that the
            ' original load number can still find its forces. Example: loads at 170 and 40 end as
            ' distances 40, 170 with indices 2, 1.
            For LoadCounter = 1 To j_short
                For j = LoadCounter + 1 To j_short
                    If LoadDistance(LoadCounter) > LoadDistance(j) Then
                        Temp_double = LoadDistance(LoadCounter)
                        LoadDistance(LoadCounter) = LoadDistance(j)
                        LoadDistance(j) = Temp_double
                        i = LoadIndex(LoadCounter)
                        LoadIndex(LoadCounter) = LoadIndex(j)
                        LoadIndex(j) = i
                    End If
                Next j
            Next LoadCounter

            '++++++++++++++++++++++++++++++    calculate force on left element for radial forces +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            LoadCounter = 1
            ForceToLeftSideLoads = 0
            ' OrElse stops LoadDistance(1) from being read when there are no loads and the array
            ' holds only index 0. Because the list is sorted, X_Force at or before the smallest
            ' position means no load lies to its left. A load exactly at X_Force is not counted.
            If NumLoads = 0 OrElse X_Force <= LoadDistance(LoadCounter) Then
                ForceToLeftSideLoads = 0
            Else
                ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XYPlane
                For LoadCounter = LoadCounter + 1 To NumLoads
                    If X_Force > LoadDistance(LoadCounter) Then
                        ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XYPlane
                    End If
                Next LoadCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If optShear.Checked = True Then
                ' Area of a full circular section, pi d squared over 4, per element, with the same
                ' mean diameter for cones. Example: d = 40 gives about 1256.6.
                ReDim CalculatedShearArea(NumElements)
                For ElementCounter = 1 To NumElements
                    ShaftDiameter = mShaft.Item(ElementCounter).Diameter * 1000
                    If mShaft.Item(ElementCounter).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                        ShaftDiameter = (mShaft.Item(ElementCounter).Diameter * 1000 + mShaft.Item(ElementCounter).SecondConeDiameter * 1000) / 2
                    End If
                    CalculatedShearArea(ElementCounter) = Math.PI * (ShaftDiameter ^ 2) / 4
                Next ElementCounter

                ShaftLength = mShaft.Item(1).Length * 1000
                DistanceFromStart = 0
                DistanceFromEnd = 0
                ' Self-weight left of the section is the unit weight of the element holding
                ' X_Force times the distance into it, plus the full weight of every earlier
                ' element. Example: element 1 of length 100 at 0.2 per unit and X_Force 130 in
                ' element 2 at 0.1 gives 0.1 * 30 + 0.2 * 100 = 23. At a boundary the left element
                ' matches first. Beyond the last element the weight stays 0.
                For ElementCounter = 1 To NumElements ' calculate section weight
                    DistanceFromEnd = DistanceFromEnd + mShaft.Item(ElementCounter).Length * 1000
                    If DistanceFromStart <= X_Force And X_Force <= DistanceFromEnd Then
                        SectionDistance = arrElementWt(ElementCounter) * (X_Force - DistanceFromStart) ' weight of section upto selected loaction which is to be consider
                        For i = 1 To ElementCounter - 1
                            SectionDistance = SectionDistance + arrElementWt(i) * (mShaft.Item(i).Length * 1000)
                        Next i
                        Exit For
                    End If
                    DistanceFromStart = DistanceFromStart + mShaft.Item(ElementCounter).Length * 1000
                Next ElementCounter

                ' ShaftLength is reused as the running end of each element, to find the element
                ' whose area divides the shear. The first element whose end reaches X_Force is
                ' chosen.
                For ElementCounter = 1 To NumElements
                    If X_Force <= ShaftLength Then
                        UniteWtaftSectionDistance = (ForceToLeftSideSupports - ForceToLeftSideLoads - SectionDistance) / CalculatedShearArea(ElementCounter)
                        Exit For
                    Else
                        ShaftLength = ShaftLength + mShaft.Item(ElementCounter + 1).Length * 1000
                    End If
                Next ElementCounter
            ElseIf optForce.Checked = True Then
                DistanceFromStart = 0
                DistanceFromEnd = 0
                For ElementCounter = 1 To NumElements ' calculate section weight
                    DistanceFromEnd = DistanceFromEnd + mShaft.Item(ElementCounter).Length * 1000
                    If DistanceFromStart <= X_Force And X_Force <= DistanceFromEnd Then
                        SectionDistance = arrElementWt(ElementCounter) * (X_Force - DistanceFromStart) ' weight of section upto selected loaction which is to be consider
                        For i = 1 To ElementCounter - 1
                            SectionDistance = SectionDistance + arrElementWt(i) * (mShaft.Item(i).Length * 1000)
                        Next i
                        Exit For
                    End If
                    DistanceFromStart = DistanceFromStart + mShaft.Item(ElementCounter).Length * 1000
                Next ElementCounter
                ' Without optShear the plain force is returned, self-weight included.
                UniteWtaftSectionDistance = ForceToLeftSideSupports - ForceToLeftSideLoads - SectionDistance
            End If
            getForceValue_XY = UniteWtaftSectionDistance
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same calculation as getForceValue_XY, but it uses XZ reactions and XZ radial forces and
    ''' subtracts no self-weight, so shaft weight only affects the XY plane.
    ''' </summary>
    Public Function getForceValue_XZ(X_Force As Double) As Double
        Try
            Dim ElementCounter As Short
            Dim NumElements As Double
            Dim NumLoads As Double
            Dim NumSupports As Double
            Dim SupportCounter As Short
            Dim LoadCounter As Short
            Dim ForceToLeftSideSupports As Double
            Dim ForceToLeftSideLoads As Double
            Dim NumUniteDistributeLoads As Short
            Dim arrElementWt As Double()
            Dim ShaftDiameter As Double
            Dim CalculatedShearArea() As Double
            Dim ShaftLength As Double
            Dim Selected_ElementWeight As Double
            Dim LoadDistance As Double()
            Dim j As Double
            Dim j_short As Short
            Dim i As Short
            Dim TempDistance As Double
            Dim UniteWtaftSectionDistance As Double
            Dim arrTempLocation() As Double
            Dim Temp_Double As Double
            Dim ForceToRightOfSection As Double
            Dim ForceToLeftOfSection As Double

            '++++++++++++++++++++++    calculate force on left element both supports and loads to its left side       +++++++++++++++++++++++++++++++++++++++++
            NumElements = mShaft.Count
            NumLoads = mShaft.LoadCount
            NumSupports = mShaft.SupportCount
            Dim arrSupport_XZ(NumSupports) As Double
            For SupportCounter = 1 To NumSupports
                arrSupport_XZ(SupportCounter) = mShaft.Supports(SupportCounter).Reaction_XZPlane
            Next SupportCounter

            SupportCounter = 1
            ForceToLeftSideSupports = 0
            ' Same counting rule as in the XY plane: nothing if X_Force is before support 1, then
            ' support 1 from its own position and later supports only strictly beyond theirs.
            If X_Force < SupportDistance_FromFirstElement(SupportCounter) Then
                ForceToLeftSideSupports = 0
            Else
                ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XZ(SupportCounter)
                For SupportCounter = SupportCounter + 1 To NumSupports
                    If X_Force > SupportDistance_FromFirstElement(SupportCounter) Then
                        ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XZ(SupportCounter)
                    End If
                Next SupportCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

            ' arrange in ascending order

            j_short = NumLoads
            ' Load positions and the index-carrying sort repeat the XY steps so that this function
            ' stands alone.
            ReDim LoadDistance(j_short)
            Dim LoadIndex(j_short) As Short
            For LoadCounter = 1 To j_short
                LoadDistance(LoadCounter) = 0
                LoadIndex(LoadCounter) = LoadCounter
                If mShaft.Loads(LoadCounter).ElementNumber = 1 Then
                    LoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                ElseIf mShaft.Loads(LoadCounter).ElementNumber <> 1 Then
                    LoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                    For i = 2 To NumElements
                        If i <= mShaft.Loads(LoadCounter).ElementNumber Then
                            LoadDistance(LoadCounter) = LoadDistance(LoadCounter) + mShaft.Item(i - 1).Length * 1000
                        End If
                    Next i
                End If
            Next LoadCounter
            For LoadCounter = 1 To j_short
                For j = LoadCounter + 1 To j_short
                    If LoadDistance(LoadCounter) > LoadDistance(j) Then
                        Temp_Double = LoadDistance(LoadCounter)
                        LoadDistance(LoadCounter) = LoadDistance(j)
                        LoadDistance(j) = Temp_Double
                        i = LoadIndex(LoadCounter)
                        LoadIndex(LoadCounter) = LoadIndex(j)
                        LoadIndex(j) = i
                    End If
                Next j
            Next LoadCounter

            '++++++++++++++++++++++++++++++    calculate force on left element for radial forces +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            LoadCounter = 1
            ForceToLeftSideLoads = 0
            ' OrElse guards the empty load list, and loads exactly at X_Force are left out.
            If NumLoads = 0 OrElse X_Force <= LoadDistance(LoadCounter) Then
                ForceToLeftSideLoads = 0
            Else
                ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XZPlane
                For LoadCounter = LoadCounter + 1 To NumLoads
                    If X_Force > LoadDistance(LoadCounter) Then
                        ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XZPlane
                    End If
                Next LoadCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            If optShear.Checked = True Then
                ReDim CalculatedShearArea(NumElements)
                For ElementCounter = 1 To NumElements
                    ShaftDiameter = mShaft.Item(ElementCounter).Diameter * 1000
                    If mShaft.Item(ElementCounter).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                        ShaftDiameter = (mShaft.Item(ElementCounter).Diameter * 1000 + mShaft.Item(ElementCounter).SecondConeDiameter * 1000) / 2
                    End If
                    CalculatedShearArea(ElementCounter) = Math.PI * (ShaftDiameter ^ 2) / 4
                Next ElementCounter
                ' Picks the first element whose running end reaches X_Force and divides by its
                ' circular area.
                ShaftLength = mShaft.Item(1).Length * 1000
                For ElementCounter = 1 To NumElements
                    If X_Force <= ShaftLength Then
                        UniteWtaftSectionDistance = (ForceToLeftSideSupports - ForceToLeftSideLoads) / CalculatedShearArea(ElementCounter)
                        Exit For
                    Else
                        ShaftLength = ShaftLength + mShaft.Item(ElementCounter + 1).Length * 1000
                    End If
                Next ElementCounter
            ElseIf optForce.Checked = True Then
                UniteWtaftSectionDistance = ForceToLeftSideSupports - ForceToLeftSideLoads
            End If
            getForceValue_XZ = UniteWtaftSectionDistance
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Magnitude of the shear from both planes, computed as the square root of the sum of squares.
    ''' Example: 3 and 4 give 5. The sign is lost, and each call recomputes both plane functions in
    ''' full.
    ''' </summary>
    Private Function getForceValue_Sum(X_Sum As Double) As Double
        Try
            Dim UniteWt_XY As Double
            Dim UniteWt_XZ As Double
            Dim UniteWt_Sum As Double

            UniteWt_XY = getForceValue_XY(X_Sum)
            UniteWt_XZ = getForceValue_XZ(X_Sum)
            getForceValue_Sum = (UniteWt_XY ^ 2 + UniteWt_XZ ^ 2) ^ 0.5
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the bending moment at X_Moment in the XY plane, taken from the left side. It adds
    ''' support reactions times their lever arms and subtracts radial loads times their lever arms.
    ''' It also subtracts each applied load moment scaled by 1000 and the moment of the shaft's own
    ''' weight, then divides by 1000. With optBend checked, the result becomes stress through the
    ''' section modulus of the element at X_Moment.
    ''' </summary>
    Public Function getMomentValue_XY(X_Moment As Double) As Double
        Try
            Dim NumSupports As Short
            Dim SupportCounter As Short
            Dim LoadCounter As Short
            Dim ElementCounter As Short
            Dim NumElements As Short
            Dim NumLoads As Short
            Dim NumUniteDistributeLoads As Short
            Dim ForceToLeftSideSupports As Double
            Dim ForceToLeftSideLoads As Double
            Dim ForceToLeftOfSection As Double
            Dim ForceToRightOfSection As Double
            Dim WeightOfSectionsBeforeSection As Double
            Dim BendingMomentToRightOfSection As Double
            Dim ShaftDiameter As Double
            Dim CalculatedShearArea() As Double
            Dim ShaftLength As Double
            Dim ElementWeight As Double
            Dim arrElementWt() As Double
            Dim ShaftLengthElementWise As Double
            Dim elementWt As Double
            Dim DistanceFromStart As Double
            Dim Temp_Double As Double
            Dim TempDistance As Double
            Dim arrLoadDistance As Double()
            Dim ForceRsultant As Double
            Dim ElementNumOfSelectedLocation As Integer
            Dim UniteWtaftSectionDistance As Double
            Dim arrTempLocation() As Double
            Dim ForceAtSection As Double
            Dim SectionDistance As Double
            Dim MomentAtSection As Double
            Dim arrTempDistance As Double()
            Dim LoadDistance As Double
            Dim arrBendMomentDistributedLoad As Double()
            Dim BendingMomentDistributedLoad As Double
            Dim BendingMomentAtSection_XY As Double
            Dim SectionNumber As Double
            Dim j_short As Double
            Dim j As Double




            NumLoads = mShaft.LoadCount
            NumSupports = mShaft.SupportCount
            NumElements = mShaft.Count
            Dim arrSupport_XY(NumSupports) As Double
            For SupportCounter = 1 To NumSupports
                arrSupport_XY(SupportCounter) = mShaft.Supports(SupportCounter).Reaction_XYPlane
            Next SupportCounter
            j_short = NumLoads
            ReDim arrBendMomentDistributedLoad(j_short)
            ' The second ReDim replaces the first, so the array is sized by element count; it
            ' holds each element's weight per unit length, computed as in getForceValue_XY.
            ReDim arrBendMomentDistributedLoad(NumElements)
            For ElementCounter = 1 To NumElements ' calculate weight of each element 
                ShaftDiameter = mShaft.Item(ElementCounter).Diameter * 1000
                If mShaft.Item(ElementCounter).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                    ShaftDiameter = (mShaft.Item(ElementCounter).Diameter * 1000 + mShaft.Item(ElementCounter).SecondConeDiameter * 1000) / 2
                End If
                TempDistance = mShaft.Item(ElementCounter).Length * 1000
                arrBendMomentDistributedLoad(ElementCounter) = calculateSectionWeight(ShaftDiameter, TempDistance) / TempDistance
            Next ElementCounter

            BendingMomentDistributedLoad = 0
            LoadDistance = 0
            ' Elements wholly left of the section act as a point weight w times L at their centre,
            ' with lever arm L/2 plus the gap from the element end to X_Moment. The element
            ' containing X_Moment adds w times the covered distance squared over 2. Example: w 0.2
            ' over 100, then w 0.1 at X_Moment 130 with ElementDistance_FromFirstElement(1) at
            ' 100: 0.2 * 100 * 80 + 0.1 * 900 / 2 = 1645.
            For ElementCounter = 1 To NumElements
                LoadDistance = LoadDistance + mShaft.Item(ElementCounter).Length * 1000
                If X_Moment <= LoadDistance Then
                    If ElementCounter <> 1 Then
                        BendingMomentDistributedLoad = BendingMomentDistributedLoad + arrBendMomentDistributedLoad(ElementCounter) * (X_Moment - ElementDistance_FromFirstElement(ElementCounter - 1)) ^ 2 / 2
                    Else
                        BendingMomentDistributedLoad = BendingMomentDistributedLoad + arrBendMomentDistributedLoad(ElementCounter) * (X_Moment ^ 2) / 2
                    End If
                    Exit For
                Else
                    BendingMomentDistributedLoad = BendingMomentDistributedLoad + arrBendMomentDistributedLoad(ElementCounter) * (mShaft.Item(ElementCounter).Length * 1000) * ((mShaft.Item(ElementCounter).Length * 1000 / 2) + (X_Moment - ElementDistance_FromFirstElement(ElementCounter)))
                End If
            Next ElementCounter

            '++++++++++++++++++++++++++++++++      for loads       ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            j_short = NumLoads
            ' Absolute load positions are worked out the same way as in the force functions,
            ' followed by the same sort that carries LoadIndex.
            ReDim arrLoadDistance(j_short)
            For LoadCounter = 1 To j_short
                arrLoadDistance(LoadCounter) = 0
                If mShaft.Loads(LoadCounter).ElementNumber = 1 Then
                    arrLoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                ElseIf mShaft.Loads(LoadCounter).ElementNumber <> 1 Then
                    arrLoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                    For ElementCounter = 2 To NumElements
                        If ElementCounter <= mShaft.Loads(LoadCounter).ElementNumber Then
                            arrLoadDistance(LoadCounter) = arrLoadDistance(LoadCounter) + mShaft.Item(ElementCounter - 1).Length * 1000
                        End If
                    Next ElementCounter
                End If
            Next LoadCounter
            Dim LoadIndex(j_short) As Short
            Dim Temp_Index As Short
            For LoadCounter = 1 To j_short
                LoadIndex(LoadCounter) = LoadCounter
            Next LoadCounter
            For LoadCounter = 1 To j_short
                For j = LoadCounter + 1 To j_short
                    If arrLoadDistance(LoadCounter) > arrLoadDistance(j) Then
                        Temp_Double = arrLoadDistance(LoadCounter)
                        arrLoadDistance(LoadCounter) = arrLoadDistance(j)
                        arrLoadDistance(j) = Temp_Double
                        Temp_Index = LoadIndex(LoadCounter)
                        LoadIndex(LoadCounter) = LoadIndex(j)
                        LoadIndex(j) = Temp_Index
                    End If
                Next j
            Next LoadCounter

            '++++++++++++++++++++++    calculate force on left element       +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            SupportCounter = 1
            ForceToLeftSideSupports = 0
            ' For supports the tie rule does not change the sum, because a support exactly at
            ' X_Moment has a lever arm of zero.
            If X_Moment <= SupportDistance_FromFirstElement(SupportCounter) Then
                ForceToLeftSideSupports = 0
            Else
                ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XY(SupportCounter) * (X_Moment - SupportDistance_FromFirstElement(SupportCounter))
                For SupportCounter = SupportCounter + 1 To NumSupports
                    If X_Moment >= SupportDistance_FromFirstElement(SupportCounter) Then
                        ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XY(SupportCounter) * (X_Moment - SupportDistance_FromFirstElement(SupportCounter))
                    End If
                Next SupportCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

            '++++++++++++++++++++++    calculate force on left element for loads      ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            LoadCounter = 1
            ForceToLeftSideLoads = 0
            ' A load exactly at X_Moment adds nothing through its radial force but still adds its
            ' applied moment. That happens for the later sorted loads, which use >=, and not for
            ' the first one, which needs X_Moment strictly beyond it.
            If NumLoads = 0 OrElse X_Moment <= arrLoadDistance(LoadCounter) Then
                ForceToLeftSideLoads = 0
            Else
                ' bending moments due to sudden forces
                ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).BendingMoment_XYPlane * 1000 + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XYPlane * (X_Moment - arrLoadDistance(LoadCounter))
                For LoadCounter = LoadCounter + 1 To NumLoads
                    If X_Moment >= arrLoadDistance(LoadCounter) Then
                        ' bending moments due to sudden forces
                        ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).BendingMoment_XYPlane * 1000 + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XYPlane * (X_Moment - arrLoadDistance(LoadCounter))
                    End If
                Next LoadCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            MomentAtSection = (ForceToLeftSideSupports - ForceToLeftSideLoads - BendingMomentDistributedLoad) / 1000
            ' Divides by the section modulus of the first element whose running end reaches
            ' X_Moment, then scales by 1000. BendSectionModulus must hold an entry for that
            ' element.
            If optBend.Checked = True Then
                ShaftLength = calculateShaftLength
                ShaftLengthElementWise = mShaft.Item(1).Length * 1000
                For ElementCounter = 1 To NumElements
                    If X_Moment <= ShaftLengthElementWise Then
                        MomentAtSection = MomentAtSection / BendSectionModulus(ElementCounter)
                        Exit For
                    Else
                        ShaftLengthElementWise = ShaftLengthElementWise + mShaft.Item(ElementCounter + 1).Length * 1000
                    End If
                Next ElementCounter
                MomentAtSection = MomentAtSection * 1000
            ElseIf optMoment.Checked = True Then
                MomentAtSection = (ForceToLeftSideSupports - ForceToLeftSideLoads - BendingMomentDistributedLoad) / 1000
            End If
            getMomentValue_XY = MomentAtSection

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same moment calculation as getMomentValue_XY in the XZ plane, with no self-weight term.
    ''' Unlike the XY version, every load after the first needs X_Moment strictly beyond it before
    ''' its applied moment counts.
    ''' </summary>
    Public Function getMomentValue_XZ(X_Moment As Double) As Double
        Try

            Dim NumSupports As Double
            Dim SupportCounter As Short
            Dim LoadCounter As Short
            Dim ElementCounter As Short
            Dim NumElements As Short
            Dim NumLoads As Short
            Dim NumUniteDistributeLoads As Short
            Dim ForceToLeftSideSupports As Double
            Dim ForceToLeftSideLoads As Double
            Dim ForceToLeftOfSection As Double
            Dim ForceToRightOfSection As Double
            Dim WeightOfSectionsBeforeSection As Double
            Dim BendingMomentToRightOfSection As Double
            Dim ShaftDiameter As Double
            Dim CalculatedShearArea() As Double
            Dim ShaftLength As Double
            Dim ElementWeight As Double
            Dim arrElementWt() As Double
            Dim ShaftLengthElementWise As Double
            Dim elementWt As Double
            Dim DistanceFromStart As Double
            Dim Temp_Double As Double
            Dim TempDistance As Double
            Dim arrLoadDistance As Double()
            Dim ForceRsultant As Double
            Dim ElementNumOfSelectedLocation As Integer
            Dim UniteWtaftSectionDistance As Double
            Dim arrTempLocation() As Double
            Dim ForceAtSection As Double
            Dim SectionDistance As Double
            Dim MomentAtSection As Double
            Dim arrTempDistance As Double()
            Dim LoadDistance As Double
            Dim arrBendMomentDistributedLoad As Double()
            Dim BendingMomentDistributedLoad As Double
            Dim SectionNumber As Double
            Dim BendingMoment_XZ As Double
            Dim j_short As Double
            Dim j As Double

            '++++++++++++++++++++++    calculate force on left element both supports and loads to its left side       +++++++++++++++++++++++++++++++++++++++++
            NumLoads = mShaft.LoadCount
            NumSupports = mShaft.SupportCount
            NumElements = mShaft.Count

            Dim arrSupport_XZ(NumSupports) As Double
            For SupportCounter = 1 To NumSupports
                arrSupport_XZ(SupportCounter) = mShaft.Supports(SupportCounter).Reaction_XZPlane
            Next SupportCounter

            '++++++++++++++++++++++++++++++++      for loads       ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            j_short = NumLoads
            ' Load positions are scaled and offset by the lengths of earlier elements, then sorted
            ' with LoadIndex carried along, exactly as in the XY version.
            ReDim arrLoadDistance(j_short)
            For LoadCounter = 1 To j_short
                arrLoadDistance(LoadCounter) = 0
                If mShaft.Loads(LoadCounter).ElementNumber = 1 Then
                    arrLoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                ElseIf mShaft.Loads(LoadCounter).ElementNumber <> 1 Then
                    arrLoadDistance(LoadCounter) = mShaft.Loads(LoadCounter).loadDistance * 1000
                    For ElementCounter = 2 To NumElements
                        If ElementCounter <= mShaft.Loads(LoadCounter).ElementNumber Then
                            arrLoadDistance(LoadCounter) = arrLoadDistance(LoadCounter) + mShaft.Item(ElementCounter - 1).Length * 1000
                        End If
                    Next ElementCounter
                End If
            Next LoadCounter

            Dim LoadIndex(j_short) As Short
            Dim Temp_Index As Short
            For LoadCounter = 1 To j_short
                LoadIndex(LoadCounter) = LoadCounter
            Next LoadCounter
            For LoadCounter = 1 To j_short
                For j = LoadCounter + 1 To j_short
                    If arrLoadDistance(LoadCounter) > arrLoadDistance(j) Then
                        Temp_Double = arrLoadDistance(LoadCounter)
                        arrLoadDistance(LoadCounter) = arrLoadDistance(j)
                        arrLoadDistance(j) = Temp_Double
                        Temp_Index = LoadIndex(LoadCounter)
                        LoadIndex(LoadCounter) = LoadIndex(j)
                        LoadIndex(j) = Temp_Index
                    End If
                Next j
            Next LoadCounter

            '++++++++++++++++++++++    calculate force on left element       +++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            SupportCounter = 1
            ForceToLeftSideSupports = 0
            ' The reaction lever arms follow the XY rule: support 1 only once X_Moment is beyond
            ' it, later supports from their position on.
            If X_Moment <= SupportDistance_FromFirstElement(SupportCounter) Then
                ForceToLeftSideSupports = 0
            Else
                ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XZ(SupportCounter) * (X_Moment - SupportDistance_FromFirstElement(SupportCounter))
                For SupportCounter = SupportCounter + 1 To NumSupports
                    If X_Moment >= SupportDistance_FromFirstElement(SupportCounter) Then
                        ForceToLeftSideSupports = ForceToLeftSideSupports + arrSupport_XZ(SupportCounter) * (X_Moment - SupportDistance_FromFirstElement(SupportCounter))
                    End If
                Next SupportCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

            '++++++++++++++++++++++    calculate force on left element for loads      ++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            LoadCounter = 1
            ForceToLeftSideLoads = 0
            If NumLoads = 0 OrElse X_Moment <= arrLoadDistance(LoadCounter) Then
                ForceToLeftSideLoads = 0
            Else
                ' bending moments due to sudden forces
                ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).BendingMoment_XZPlane * 1000 + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XZPlane * (X_Moment - arrLoadDistance(LoadCounter))
                For LoadCounter = LoadCounter + 1 To NumLoads
                    If X_Moment > arrLoadDistance(LoadCounter) Then
                        ' bending moments due to sudden forces
                        ForceToLeftSideLoads = ForceToLeftSideLoads + mShaft.Loads(LoadIndex(LoadCounter)).BendingMoment_XZPlane * 1000 + mShaft.Loads(LoadIndex(LoadCounter)).RadialForce_XZPlane * (X_Moment - arrLoadDistance(LoadCounter))
                    End If
                Next LoadCounter
            End If
            '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
            MomentAtSection = (ForceToLeftSideSupports - ForceToLeftSideLoads) / 1000
            ' Divides by the section modulus of the element containing X_Moment, then scales by
            ' 1000 to match the XY result.
            If optBend.Checked = True Then
                ShaftLength = calculateShaftLength
                ShaftLengthElementWise = mShaft.Item(1).Length * 1000
                For ElementCounter = 1 To NumElements
                    If X_Moment <= ShaftLengthElementWise Then
                        MomentAtSection = MomentAtSection / BendSectionModulus(ElementCounter)
                        Exit For
                    Else
                        ShaftLengthElementWise = ShaftLengthElementWise + mShaft.Item(ElementCounter + 1).Length * 1000
                    End If
                Next ElementCounter
                MomentAtSection = MomentAtSection * 1000
            ElseIf optMoment.Checked = True Then
                MomentAtSection = (ForceToLeftSideSupports - ForceToLeftSideLoads) / 1000
            End If
            getMomentValue_XZ = MomentAtSection

        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Magnitude of the bending moment from both planes as the square root of the sum of squares.
    ''' MomentRotationDeflectionGraph uses this to fill arrMoment_Sum, and it is never negative.
    ''' </summary>
    Private Function getMomentValue_Sum(X_Sum As Double) As Double
        Try
            Dim Bending_XY As Double
            Dim Bending_XZ As Double
            Dim Bending_Sum As Double

            Bending_XY = getMomentValue_XY(X_Sum)
            Bending_XZ = getMomentValue_XZ(X_Sum)

            getMomentValue_Sum = (Bending_XY ^ 2 + Bending_XZ ^ 2) ^ 0.5
        Catch ex As Exception
        End Try
    End Function
End Class
End Namespace
