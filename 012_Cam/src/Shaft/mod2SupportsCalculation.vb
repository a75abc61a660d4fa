' Computes the support reactions and support rotations of a shaft resting on two supports.
' Elements, loads and supports are read through frm.Shaft, and Reaction_* and Rotation_* are
' written back onto supports 1 and 2. calculationForTwoSupports runs a fixed chain: cumulative
' positions of element ends, loads and supports; section properties; weights per unit length;
' force and couple balance; then rotations. Rotations use the moment-area method: bending-moment
' values are placed at element boundaries and load points, the diagram is split into triangles
' scaled by the least moment of inertia in the span, and area times centroid distance is summed.
' The stages hand data to each other through module fields (momentIndex, MomentLoadCrossSection,
' the tables and the rotationSupp sums), so each routine that fills them must be followed directly
' by the routines that read them.
Namespace Shaft
Module mod2SupportsCalculation

    ''' <summary>
    ''' Support numbers used as indices into frm.Shaft.Supports. Every balance and rotation in this
    ''' module is written onto supports 1 and 2.
    ''' </summary>
    Const SupportA_Index As Short = 1
    Const SupportB_Index As Short = 2

    ''' <summary>
    ''' Moment of the shaft weight beyond the second support, taken about that support.
    ''' calculateOverHangFinal_RotationUDL stores it here.
    ''' </summary>
    Dim totalMomentDueToUDL As Double
    ''' <summary>
    ''' Working table for one load in one plane. Column 1 holds moment-diagram triangle areas
    ''' divided by the local inertia ratio. Column 2 holds each centroid's distance from support 2
    ''' and column 3 its distance from support 1. Columns 4 and 5 hold area times distance over the
    ''' span. Each radial-force table routine re-dimensions it, so it only holds the latest load and
    ''' plane.
    ''' </summary>
    Dim RadialForceTable(,) As Double
    Dim rftRows As Short
    ''' <summary>
    ''' Sums of columns 4 and 5 of RadialForceTable. They are turned into the rotations of supports
    ''' 1 and 2 before being added to the rotationSupp sums.
    ''' </summary>
    Dim totRFTCol4 As Double
    Dim totRFTCol5 As Double
    ''' <summary>
    ''' Same column layout as RadialForceTable, used for applied couples. mftRows is its row count,
    ''' and calculateMomentForBendingMoment reads both to take the totals after each table call.
    ''' </summary>
    Dim MomentForceTable(,) As Double
    Dim mftRows As Short
    Dim totMFTCol4 As Double
    Dim totMFTCol5 As Double
    ''' <summary>
    ''' Same column layout, used for the self-weight diagrams. Its row count is worked out
    ''' separately by each weight routine, because between-support weight diagrams use rectangle,
    ''' triangle and curved-part rows.
    ''' </summary>
    Dim UDLTable(,) As Double
    Dim totUDLTCol4 As Double
    Dim totUDLTCol5 As Double
    ''' <summary>
    ''' Weight per unit scaled length of each element, indexed from 1. calculateWeight, the three
    ''' weight-rotation routines and calculateMomentDueToUnitWeight each rebuild it with the same
    ''' formula.
    ''' </summary>
    Dim UnitWeight() As Double
    ''' <summary>
    ''' Bending moments at the diagram points of the load being processed. Rows start at 0; column 0
    ''' is the XY plane and column 1 the XZ plane. Each stage re-dimensions it at its start, so no
    ''' values pass from one stage to the next.
    ''' </summary>
    Dim MomentLoadCrossSection(,) As Double
    ''' <summary>
    ''' Number of interior boundary rows written to MomentLoadCrossSection for the current load. The
    ''' rotation-table routines size their tables from it, so it must not change between filling the
    ''' moments and calling those routines.
    ''' </summary>
    Dim momentIndex As Short
    ''' <summary>
    ''' Index into MomentOfInertia for the stretch being tabulated. The table routines walk it
    ''' forward as they cross element boundaries, so each area is scaled by the section it lies on.
    ''' </summary>
    Dim elementIndex As Short
    ''' <summary>
    ''' Per-stage rotation sums for supports 1 and 2 in each plane. They are zeroed before each
    ''' stage, the per-load table routines add to them, and the stage adds them onto the support
    ''' objects at its end.
    ''' </summary>
    Dim rotationSupp1_XY As Double
    Dim rotationSupp1_XZ As Double
    Dim rotationSupp2_XY As Double
    Dim rotationSupp2_XZ As Double
    Dim arrMomentDueToWeight() As Double
    ''' <summary>
    ''' Moment due to weight at each whole-millimetre offset from the first support.
    ''' calculateRotationDueToUDL fills it and findMaximumMomentDueToWeight scans ranges of it.
    ''' </summary>
    Dim arrMomentDueToWeightUDL() As Double
    ''' <summary>
    ''' Absolute position of the largest value found by the latest findMaximumMomentDueToWeight
    ''' call: the winning index plus the first support's position.
    ''' </summary>
    Dim MaxMomentAt_X As Double
    ''' <summary>
    ''' Moment at the support next to the overhang, set per load by the overhang stage routines.
    ''' Their XY and XZ table routines add it as the diagram point at that support.
    ''' </summary>
    Dim momentSupportXY As Double
    Dim momentSupportXZ As Double

    ''' <summary>
    ''' Shaft data source for every routine in this module. It is created when the module's fields
    ''' are first initialised.
    ''' </summary>
    Dim frm As New frmShaft

    '' This routine will call other individual calculations routine to perform all defined calculations

    Public Sub calculationForTwoSupports()
        ' An error in any step ends the run and goes on to the caller.

        If EditFlag = False Then
            ' Defaults apply only when EditFlag is False. An empty Material sets all three
            ' constants. The two lines below still catch a zero modulus or density left after a
            ' material was chosen. ModOfRigidity is not refilled on its own.
            If Material = "" Then
                ModOfElas = 210000 'N/mm2
                ModOfRigidity = 81000 'N/mm2
                Rho = 7850 'Kg/mm3
            End If
            If ModOfElas = 0 Then ModOfElas = 210000 'N/mm2
            If Rho = 0 Then Rho = 7850 'Kg/mm3
        End If
        ''calculations

        Call calculateElementDistanceFromFirstElement()

        ' Load positions use the same cumulative scheme as the element positions. Every later step
        ' reads the three position arrays, so these calls must come first.
        Call calculateLoadDistanceFromFirstElement()

        Call calculateSupportDistanceFromFirstElement()

        ' MomentOfInertia must exist before any rotation routine runs, since every table divides
        ' its areas by an element's inertia ratio.
        Call calculateSectionParameters()

        ' Fills UnitWeight and totalShaftWeight, which calculateReactionAtSupports reads next.
        Call calculateWeight()

        ' Writes Reaction_XYPlane and Reaction_XZPlane onto supports 1 and 2. The rotation
        ' routines do not read these values; each works out its own per-load reactions.
        Call calculateReactionAtSupports()

        ' Every rotation contribution is added onto the supports' Rotation fields, which this
        ' module only adds to. The result therefore builds on whatever the support objects held
        ' before the call.
        Call calculateRotationAtSupports()
    End Sub

    '' This routine will distance from the first element to all the elements defined in the shaft
    Public Sub calculateElementDistanceFromFirstElement()
        ' Each entry is the position of an element's far end, measured from the start of element
        ' 1. Entry n is the sum of the first n lengths scaled by 1000, and entry 0 stays zero.
        ' Example: lengths 0.1, 0.2 and 0.3 give 100, 300 and 600.
        Dim j, k As Short
        Dim shaftLength As Double
        Dim shaftElementCount As Short

        shaftLength = 0
        shaftElementCount = frm.Shaft.Count

        ' ReDim gives indices 0 to count, so the arrays can be read with the 1-based element
        ' numbers used throughout.
        ReDim ElementDistance_FromFirstElement(shaftElementCount)

        ''1st shaft element distance remains the same
        ElementDistance_FromFirstElement(1) = frm.Shaft.Item(1).Length * 1000


        ''rest of the elements are summed from the previous elements
        shaftLength = ElementDistance_FromFirstElement(1)
        ' shaftLength carries the running end position, so each pass adds only the current
        ' element's length.
        For j = 2 To shaftElementCount
            ElementDistance_FromFirstElement(j) = shaftLength + frm.Shaft.Item(j).Length * 1000
            shaftLength = shaftLength + frm.Shaft.Item(j).Length * 1000
        Next

    End Sub

    ''This routine will distance from the first element to all the loads defined in the shaft
    Public Sub calculateLoadDistanceFromFirstElement()
        ' A load's position is the summed scaled lengths of the elements before its element, plus
        ' its own scaled offset inside that element. Example: lengths 0.1 and 0.2 and a load on
        ' element 3 at 0.05 give 100 + 200 + 50 = 350.
        Dim i As Short, j As Short, k As Short
        Dim shaftElementCount As Short
        Dim loadCount As Short

        ''total loads in the shaft
        loadCount = frm.Shaft.LoadCount

        shaftElementCount = frm.Shaft.Count

        ReDim LoadDistance_FromFirstElement(loadCount)

        ' Each load is handled on its own. Its entry is reset to zero first, so a re-run does not
        ' add onto an old value.
        For i = 1 To loadCount

            LoadDistance_FromFirstElement(i) = 0

            ''if load is defined on the first element, then calcuate load distance directly
            If frm.Shaft.Loads(i).ElementNumber = 1 Then
            Else

                ''summed up from the previous elements
                For j = 2 To shaftElementCount
                    ' j runs from 2 to the element count and adds element j−1, so exactly elements
                    ' 1 to ElementNumber−1 are summed. The empty Then branch above skips this for
                    ' loads on element 1.
                    If j <= frm.Shaft.Loads(i).ElementNumber Then
                        LoadDistance_FromFirstElement(i) = LoadDistance_FromFirstElement(i) + frm.Shaft.Item(j - 1).Length * 1000
                    End If
                Next
            End If


            ' The offset inside the element is scaled by 1000, like the lengths.
            LoadDistance_FromFirstElement(i) = LoadDistance_FromFirstElement(i) + frm.Shaft.Loads(i).loadDistance * 1000

        Next

    End Sub

    ''This routine will distance from the first element to all the supports defined in the shaft
    Public Sub calculateSupportDistanceFromFirstElement()
        ' Same scheme as the load positions, applied to supports. A support whose SupportDistance
        ' equals its element's Length lands exactly on that element's end position, which later
        ' routines test for.
        Dim i As Short, j As Short, k As Short
        Dim shaftElementCount As Short
        Dim supportCout As Short

        supportCout = frm.Shaft.SupportCount

        shaftElementCount = frm.Shaft.Count

        ReDim SupportDistance_FromFirstElement(supportCout)

        For i = 1 To supportCout

            SupportDistance_FromFirstElement(i) = 0

            ''if support is defined on the first element, then calcuate support distance directly
            If frm.Shaft.Supports(i).ElementNumber = 1 Then
            Else

                ''summed up from the previous elements
                For j = 2 To shaftElementCount
                    ' Adds the lengths of elements 1 to ElementNumber−1. A support on element 1
                    ' keeps only its own offset.
                    If j <= frm.Shaft.Supports(i).ElementNumber Then
                        SupportDistance_FromFirstElement(i) = SupportDistance_FromFirstElement(i) + frm.Shaft.Item(j - 1).Length * 1000
                    End If
                Next
            End If


            ' Example: lengths 0.1 and 0.2 and a support on element 2 at 0.05 give 150.
            SupportDistance_FromFirstElement(i) = SupportDistance_FromFirstElement(i) + frm.Shaft.Supports(i).SupportDistance * 1000

        Next

    End Sub

    '' This routine performs calculations on shaft elements for section parameters
    Public Sub calculateSectionParameters()
        ' For each element this computes I = πd⁴/64, the extreme-fibre distance d/2, the bending
        ' section modulus I/(d/2), the polar moment πd⁴/32 and the torsional section modulus.
        ' Example: d = 50 mm gives I ≈ 306,796, distance 25, bending modulus ≈ 12,272, polar
        ' moment ≈ 613,592 and torsional modulus ≈ 24,544.
        Dim diameter As Double
        Dim itr As Short
        Dim shaftElementCount As Short

        shaftElementCount = frm.Shaft.Count

        ' All five arrays are re-dimensioned, and so cleared, on every call. Their length follows
        ' the current element count.
        ReDim MomentOfInertia(shaftElementCount)
        ReDim CentreOfGravity(shaftElementCount)
        ReDim BendSectionModulus(shaftElementCount)
        ReDim TorsionalSectionModulus(shaftElementCount)
        ReDim TorsionalRigidityModulus(shaftElementCount)


        ''loop through all the shaft elements and calculate parameters
        For itr = 1 To shaftElementCount
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            ''In case of cone section, take average of the cone diameters
            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                ' A cone is treated as a cylinder of the mean of its two end diameters, so 40 and
                ' 60 give 50. The weight routines use the same rule, so properties and weights
                ' describe the same cylinder.
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            MomentOfInertia(itr) = 3.14159265358979 * diameter ^ 4 / 64
            CentreOfGravity(itr) = diameter / 2
            BendSectionModulus(itr) = MomentOfInertia(itr) / CentreOfGravity(itr)
            TorsionalRigidityModulus(itr) = 3.14159265358979 * diameter ^ 4 / 32
            TorsionalSectionModulus(itr) = TorsionalRigidityModulus(itr) / CentreOfGravity(itr)

        Next itr

    End Sub

    ''This routine calculates the weights of every element in the shaft (Kg)
    Public Sub calculateWeight()
        ' UnitWeight(n) is the element's weight divided by its scaled length. totalShaftWeight
        ' adds these back up, so it equals the plain sum of the element weights.
        Dim itr As Short
        Dim sectionWeight As Double
        Dim diameter As Double
        Dim shaftElementCount As Short
        Dim elementLength As Double
        Dim energyDueWeightForUnitLength As Double

        shaftElementCount = frm.Shaft.Count

        ReDim UnitWeight(shaftElementCount)

        ' Reset first, because the loop only adds to it.
        totalShaftWeight = 0

        For itr = 1 To shaftElementCount
            ''Read the section diameter
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            ''In case of cone section, take average of the cone diameters

            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                ' Mean diameter of the cone, matching calculateSectionParameters.
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            ' A zero length makes the division below 0/0, which gives NaN in Double arithmetic and
            ' spreads into every later sum.
            elementLength = frm.Shaft.Item(itr).Length * 1000

            ''Calculate section weight
            sectionWeight = calculateSectionWeight(diameter, elementLength)

            ''Calculate section weight for element of unit length
            UnitWeight(itr) = sectionWeight / elementLength

            ' Multiplying back by the length recovers sectionWeight. The total is the weight of
            ' the whole shaft, which calculateReactionAtSupports adds to the XY load.
            totalShaftWeight = totalShaftWeight + (UnitWeight(itr) * elementLength)

        Next itr

    End Sub

    ''This routine calculates the section weight for (Kg)
    Public Function calculateSectionWeight(sectionDiameter As Double, sectionLength As Double) As Double
        ' The 1e-9 turns mm² · mm into m³, and the 9.81 turns mass into a weight force, so Rho is
        ' taken per cubic metre. Example: d = 50 mm, length 1000 mm, Rho = 7850 gives 1.9635e-3
        ' m³, 15.41 kg and 151.2.
        ''weight of the element
        calculateSectionWeight = Rho * (3.14159265358979 * sectionDiameter ^ 2 / 4) * sectionLength * (9.81 / 1000000000)
    End Function

    ''This routine calculates the total shaft length
    Private Function calculateShaftLength() As Double
        ' Returns the unscaled sum of element lengths. The caller multiplies it by 1000 to size
        ' the per-millimetre moment array.
        Dim itr As Short
        Dim shaftLength As Double
        Dim shaftElementCount As Short

        shaftElementCount = frm.Shaft.Count

        shaftLength = 0

        For itr = 1 To shaftElementCount
            shaftLength = shaftLength + frm.Shaft.Item(itr).Length
        Next itr

        calculateShaftLength = shaftLength

    End Function

    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    ''This routine calculates the support reaction
    ''due to all the loads and weight in the shaft
    '''''''''''''''''''''''''''''''''''''''''''''''''''''''
    Private Sub calculateReactionAtSupports()
        ' Finds support 2's reaction from a moment balance about support 1, then support 1's
        ' reaction from a force balance, in both planes; only the XY plane carries shaft weight.
        ' Example without weight or couples: a radial load of 1000 placed 200 past support 1 on a
        ' 500 span gives support 2 = 1000 × 200 / 500 = 400 and support 1 = 1000 − 400 = 600.
        Dim itr As Short
        Dim jtr As Short
        Dim shaftElementCount As Short
        Dim elementLength As Double
        Dim loadCount As Short
        Dim sumOfWeights As Double
        Dim distPoint As Double
        Dim tempDist As Double
        Dim sumOfLoadMoment_XYPlane As Double
        Dim sumOfLoadMoment_XZPlane As Double
        Dim sumOfLoadReaction_XYPlane As Double
        Dim sumOfLoadReaction_XZPlane As Double
        Dim totalRadialReaction_XYPlane As Double
        Dim totalRadialReaction_XZPlane As Double
        Dim supportDist As Double
        Dim supportTempDist As Double
        Dim reversedDirectionVisited As Boolean
        Dim loadDist As Double
        Dim supportNumber As Short
        Dim tempReaction As Double
        Dim diff As Double
        Dim elementRemainingLength As Double
        Dim otherOverhangLength As Double
        Dim supportElementLength As Double
        Dim elementLengthBeforeSupport As Double
        Dim supportDistance As Double

        shaftElementCount = frm.Shaft.Count

        loadCount = frm.Shaft.LoadCount

        sumOfWeights = 0
        loadDist = 0
        ' supportNumber stays 1 through the weight loop, so every element is compared with support
        ' 1's element and offset.
        supportNumber = 1
        supportDist = 0

        ' Sums each element's weight times a lever arm measured from support 1. Elements ending at
        ' or before support 1 give negative terms and the rest positive ones.
        ' elementRemainingLength carries a distance from one pass to the next. In the second
        ' branch the term uses the value left by the previous element, and the update comes after
        ' it.
        For itr = 1 To shaftElementCount

            elementLength = frm.Shaft.Item(itr).Length * 1000
            supportElementLength = frm.Shaft.Supports(supportNumber).SupportDistance * 1000


            If (frm.Shaft.Supports(supportNumber).ElementNumber = itr) Then
                ' On support 1's own element, otherOverhangLength depends on whether that element
                ' ends exactly at the support.
                If supportNumber = SupportA_Index Then
                    elementRemainingLength = 0

                    If ElementDistance_FromFirstElement(itr) = SupportDistance_FromFirstElement(1) Then
                        otherOverhangLength = supportElementLength

                    Else
                        otherOverhangLength = (elementLength / 2) - supportElementLength
                    End If
                ElseIf supportNumber = SupportB_Index Then
                    otherOverhangLength = elementLength
                End If
            Else
                otherOverhangLength = elementLength
            End If

            ' An element whose end lies at or before support 1 is on the overhang side. Its lever
            ' arm is its end's distance to the support plus half of otherOverhangLength, taken as
            ' negative.
            If ElementDistance_FromFirstElement(itr) <= SupportDistance_FromFirstElement(1) Then

                elementRemainingLength = SupportDistance_FromFirstElement(1) - ElementDistance_FromFirstElement(itr)

                sumOfWeights = sumOfWeights + (UnitWeight(itr) * elementLength * (-(elementRemainingLength + (otherOverhangLength / 2))))

            Else
                ' The element carrying the support uses otherOverhangLength alone as its lever
                ' arm. Other elements use the distance carried from the previous pass plus half
                ' their length.
                If (frm.Shaft.Supports(supportNumber).ElementNumber = itr) Then
                    sumOfWeights = sumOfWeights + (UnitWeight(itr) * elementLength * (otherOverhangLength))
                Else
                    sumOfWeights = sumOfWeights + (UnitWeight(itr) * elementLength * (elementRemainingLength + (otherOverhangLength / 2)))
                End If

                elementRemainingLength = ElementDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)
            End If
        Next itr

        sumOfLoadMoment_XYPlane = 0
        sumOfLoadMoment_XZPlane = 0

        ''Loop through all the loads to find the total moment
        For itr = 1 To loadCount

            ' tempDist is the load's signed offset from support 1, negative for loads before it.
            ' Overhang loads therefore lower the moment sum.
            tempDist = LoadDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)

            sumOfLoadMoment_XYPlane = sumOfLoadMoment_XYPlane + (frm.Shaft.Loads(itr).RadialForce_XYPlane * tempDist)
            sumOfLoadMoment_XZPlane = sumOfLoadMoment_XZPlane + (frm.Shaft.Loads(itr).RadialForce_XZPlane * tempDist)

        Next

        ''Total radial force in the shaft
        totalRadialReaction_XYPlane = calculateTotalRadialForce(1)
        totalRadialReaction_XZPlane = calculateTotalRadialForce(2)

        ' Applied couples enter the moment balance directly, scaled by 1000 to match force times
        ' distance.
        sumOfLoadReaction_XYPlane = calculateTotalBendingMoment(1)
        sumOfLoadReaction_XZPlane = calculateTotalBendingMoment(2)

        ' Span between the two supports. If both supports share one position, the divisions below
        ' give infinity or NaN.
        supportDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ''Couple Balance
        frm.Shaft.Supports(2).Reaction_XYPlane = (sumOfWeights + sumOfLoadMoment_XYPlane - (sumOfLoadReaction_XYPlane * 1000)) / (supportDistance)
        frm.Shaft.Supports(2).Reaction_XZPlane = (sumOfLoadMoment_XZPlane - (sumOfLoadReaction_XZPlane * 1000)) / (supportDistance)


        ''force Balance
        frm.Shaft.Supports(1).Reaction_XYPlane = totalRadialReaction_XYPlane + totalShaftWeight - frm.Shaft.Supports(2).Reaction_XYPlane
        frm.Shaft.Supports(1).Reaction_XZPlane = totalRadialReaction_XZPlane - frm.Shaft.Supports(2).Reaction_XZPlane


    End Sub

    ''This routine calculates the total radial force in the shaft
    Private Function calculateTotalRadialForce(Plane As Short) As Double
        ' Plane 1 sums the XY components and plane 2 the XZ components. Any other value returns 0.
        Dim itr As Short, loadCount As Double
        Dim totalRadialForce As Double

        loadCount = frm.Shaft.LoadCount

        totalRadialForce = 0

        For itr = 1 To loadCount

            ''Get the component in X-Y plane
            If Plane = 1 Then
                ' Example: loads of 300 and 700 in XY give 1000.
                totalRadialForce = totalRadialForce + frm.Shaft.Loads(itr).RadialForce_XYPlane
                ''Get the component in X-Z plane
            ElseIf Plane = 2 Then
                totalRadialForce = totalRadialForce + frm.Shaft.Loads(itr).RadialForce_XZPlane

            End If
        Next

        calculateTotalRadialForce = totalRadialForce

    End Function

    ''This routine calculates the total bending moment in the shaft
    Private Function calculateTotalBendingMoment(Plane As Short) As Double
        ' Plane 1 sums the XY couples and plane 2 the XZ couples. Any other value returns 0. The
        ' result is unscaled; the caller multiplies by 1000.
        Dim itr As Short, loadCount As Double
        Dim totalBendingMoment As Double

        loadCount = frm.Shaft.LoadCount

        totalBendingMoment = 0

        For itr = 1 To loadCount

            ''Get the component in X-Y plane
            If Plane = 1 Then

                totalBendingMoment = totalBendingMoment + frm.Shaft.Loads(itr).BendingMoment_XYPlane

                ''Get the component in X-Z plane
            ElseIf Plane = 2 Then
                totalBendingMoment = totalBendingMoment + frm.Shaft.Loads(itr).BendingMoment_XZPlane

            End If
        Next

        calculateTotalBendingMoment = totalBendingMoment

    End Function

    ''This routine initialises the variables required for deflection calculations
    Private Sub calculateRotationAtSupports()

        ''initialise the variables

        rotationSupp1_XY = 0
        ' calculateMomentForRadialForce adds to these sums without zeroing them, so they are
        ' cleared here first. The later stages zero them themselves.
        rotationSupp1_XZ = 0
        rotationSupp2_XY = 0
        rotationSupp2_XZ = 0

        ''calculate deflection for radial force
        Call calculateMomentForRadialForce()


        ''calculate deflection for bending moments
        Call calculateMomentForBendingMoment()

        ''calculate over hang for radial force
        Call OverHangInitialMoment_RadialForce()
        ' Each stage covers one kind of load: radial forces and couples between the supports
        ' first, then loads before support 1, then loads beyond support 2. Each stage adds its own
        ' sums to the supports before the next begins.
        Call OverHangInitialMoment_BendingMoment()


        ''calculate overhang final moment for radial force
        Call OverHangFinalMoment_RadialForce()
        Call OverHangFinalMoment_BendingMoment()

        ' The three weight routines are always given supports 1 and 2. They add only to the XY
        ' rotations, matching the reaction balance, where weight enters the XY plane alone.
        Call calculateRotationDueToUDL(1, 2)
        Call calculateOverHangInitial_RotationUDL(1, 2)
        Call calculateOverHangFinal_RotationUDL(1, 2)

    End Sub

    ''This routine calculates the moment of radial force
    ''between two supports for cantelever condition
    Private Sub calculateMomentForRadialForce()
        ' For each radial load strictly between the supports, the span is treated as simply
        ' supported. The routine places the bending moment at every interior element boundary and
        ' under the load, then passes them to the XY and XZ table routines. Example: 1000 placed
        ' 200 into a 500 span gives reactions 600 and 400 and a moment under the load of 600 × 200
        ' / 1000 = 120.
        Dim itr As Short, itr1 As Short
        Dim elementCount As Short
        Dim loadCount As Short
        Dim dist As Double
        Dim loadRoundDist As Double
        Dim dist2 As Double
        Dim shaftAxis As Double
        Dim mT1 As Double
        Dim reaction(,) As Double
        Dim dist1 As Double
        Dim supportCount As Short

        ''shaft element count
        elementCount = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount

        ReDim reaction(supportCount, 2)
        ' Rows 0 to momentIndex−1 hold the boundary moments in element order, and row momentIndex
        ' holds the moment under the load. The table routines read them in that layout.
        ReDim MomentLoadCrossSection(elementCount + 1, 1)

        ' Span length, reused for every load.
        dist1 = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        For itr1 = 1 To loadCount
            dist = LoadDistance_FromFirstElement(itr1) - SupportDistance_FromFirstElement(1)
            dist2 = SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(itr1)

            ' A load exactly on a support or outside the span gives no rotation here. Loads
            ' outside the span go to the overhang stages.
            If dist > 0 And dist2 > 0 Then
                loadRoundDist = LoadDistance_FromFirstElement(itr1) - SupportDistance_FromFirstElement(1)


                ' Lever rule: support 2 carries the force times its distance from support 1 over
                ' the span, and support 1 carries the rest. Both planes use the same distances.
                reaction(2, 1) = frm.Shaft.Loads(itr1).RadialForce_XYPlane * loadRoundDist / dist1
                reaction(2, 2) = frm.Shaft.Loads(itr1).RadialForce_XZPlane * loadRoundDist / dist1

                reaction(1, 1) = frm.Shaft.Loads(itr1).RadialForce_XYPlane - reaction(2, 1)
                reaction(1, 2) = frm.Shaft.Loads(itr1).RadialForce_XZPlane - reaction(2, 2)


                ' Restarts the boundary count for this load, which also tells the table routines
                ' how many boundary rows to read.
                momentIndex = 0

                ' Stopping at elementCount−1 leaves out the last element, whose end is the shaft
                ' end.
                For itr = 1 To elementCount - 1
                    mT1 = ElementDistance_FromFirstElement(itr)
                    ' Only boundaries strictly inside the span become points. The table routines
                    ' take the moment at each support as zero and need no row for it.
                    If mT1 > SupportDistance_FromFirstElement(1) And mT1 < SupportDistance_FromFirstElement(2) Then
                        shaftAxis = mT1 - SupportDistance_FromFirstElement(1)
                        MomentLoadCrossSection(momentIndex, 0) = (reaction(1, 1) * shaftAxis) / 1000
                        MomentLoadCrossSection(momentIndex, 1) = (reaction(1, 2) * shaftAxis) / 1000
                        ' Past the load its own moment is subtracted, so the diagram falls back to
                        ' zero at support 2. Example: with the numbers above, a boundary at 400
                        ' gives (600 × 400 − 1000 × 200)/1000 = 40.
                        If shaftAxis >= loadRoundDist Then
                            MomentLoadCrossSection(momentIndex, 0) = MomentLoadCrossSection(momentIndex, 0) - (frm.Shaft.Loads(itr1).RadialForce_XYPlane * (shaftAxis - loadRoundDist)) / 1000
                            MomentLoadCrossSection(momentIndex, 1) = MomentLoadCrossSection(momentIndex, 1) - (frm.Shaft.Loads(itr1).RadialForce_XZPlane * (shaftAxis - loadRoundDist)) / 1000
                        End If


                        momentIndex = momentIndex + 1
                    End If
                Next itr

                ' Moment under the load, reaction 1 times the load's offset over 1000, stored
                ' after the boundary rows.
                MomentLoadCrossSection(momentIndex, 0) = (reaction(1, 1) * loadRoundDist) / 1000
                MomentLoadCrossSection(momentIndex, 1) = (reaction(1, 2) * loadRoundDist) / 1000

                ''calculate between supports
                Call calculateRotationRadialForceXY(itr1)

                ''calculate between supports
                Call calculateRotationRadialForceXZ(itr1)

            End If

        Next itr1

        ' The per-load sums gathered in the rotationSupp fields are added onto the supports once,
        ' after all loads.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + rotationSupp1_XY
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + rotationSupp1_XZ

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + rotationSupp2_XY
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + rotationSupp2_XZ


    End Sub


    ''This routine calculates the moment of radial force
    ''between two supports for cantelever condition
    ''in X-Y Plane

    Private Sub calculateRotationRadialForceXY(loadIndex As Short)
        ' Builds the moment-area table for one radial load in the XY plane and adds the support
        ' rotations to rotationSupp1_XY and rotationSupp2_XY. The points are the interior
        ' boundaries (type 1) and the load (type 2), sorted by position. Each stretch between two
        ' points splits into two triangles, one under each end's moment. A stretch touching a
        ' support gets a single triangle, because the moment there is zero.
        Dim itr As Short
        Dim jtr As Short
        Dim atr As Short
        Dim jitr As Short
        Dim shaftElementCount As Short
        Dim temp As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim dx As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim tempDist As Double


        shaftElementCount = frm.Shaft.Count

        ' momentIndex boundaries plus the load make momentIndex + 1 points. That gives two rows
        ' for each stretch between points and one for each stretch touching a support: 2 ×
        ' momentIndex + 2 in all. Example: no interior boundary gives 2 rows.
        actionCrossSection_Rows = (momentIndex * 2) + 2
        actionCrossSection_Cols = 5

        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = momentIndex + 1

        ' One row per point, indexed from 1; row 0 stays zero.
        Dim actionCrossSection(dx, 3) As Double

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 1

        ''for sorting the element
        ''positions of moment
        jitr = 1
        For itr = 1 To shaftElementCount

            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1) And ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                ' jtr − 1 lines up with the storage order of the boundary moments, since both
                ' loops visit elements in ascending order with the same span test.
                actionCrossSection(jtr, 2) = MomentLoadCrossSection(jtr - 1, 0)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ''add the load information to the cross sections
        atr = dx
        ' The load takes the last slot, with the moment stored after the boundary rows.
        actionCrossSection(atr, 1) = LoadDistance_FromFirstElement(loadIndex)
        actionCrossSection(atr, 2) = MomentLoadCrossSection(momentIndex, 0)
        actionCrossSection(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        atr = 1
        ' Starts at support 1's element, or at the next one when support 1 sits exactly at its
        ' element's end. SupportDistance and Length are compared unscaled.
        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        ' Least inertia in the span. Each area is divided by MomentOfInertia(elementIndex) / I_T,
        ' which scales it by I_T over the local inertia, so one division by E × I_T at the end
        ' serves every section. Example: a section with twice I_T contributes half its area.
        I_T = LeastMOI_BetweenSupports(1, 2)

        itr = 1
        jtr = 1
        jitr = 1

        l1 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        ' First stretch, from support 1 to the first point: one triangle whose height is that
        ' point's moment.
        RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)


        ' The body advances itr a second time, so each pass writes a pair of rows: the triangle
        ' under the stretch's start moment, then the one under its end moment. Passing a type 1
        ' point moves elementIndex to the next section first.
        For itr = 2 To actionCrossSection_Rows - 1
            If actionCrossSection(atr, 3) = 1 Then

                elementIndex = elementIndex + 1
            End If

            l1 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            itr = itr + 1

            RadialForceTable(itr, jtr) = (actionCrossSection(atr + 1, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            atr = atr + 1

        Next itr


        If actionCrossSection(atr, 3) = 1 Then
            elementIndex = elementIndex + 1
        End If

        ' Last stretch, from the last point to support 2: again one triangle.
        l1 = (SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1))

        RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)


        ' Column 2 holds each triangle's centroid distance from support 2. A triangle peaking at a
        ' stretch's left end has its centroid a third of the way in, and one peaking at the right
        ' end two thirds in.
        jtr = jtr + 1
        atr = 1

        itr = 1
        l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1)
        l1 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        ' The first triangle peaks at the first point, so its centroid lies l1/3 before that
        ' point, which is l2 + l1/3 from support 2.
        RadialForceTable(itr, jtr) = (l1 / 3) + l2

        For itr = 2 To actionCrossSection_Rows - 1

            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr + 1, 1)
            l1 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            ' The start-peak triangle sits two thirds of its stretch from the stretch's end, so
            ' its distance is l2 + 2 × l1 / 3; the end-peak triangle below uses l1/3.
            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            atr = atr + 1

        Next itr

        l2 = 0
        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1)

        ' The closing triangle peaks at the last point, so its centroid is two thirds of the
        ' stretch from support 2.
        RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

        ' Column 3 holds the same centroids measured from support 1.
        jtr = jtr + 1
        atr = 1

        itr = 1
        l2 = 0
        l1 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        ' The first triangle's centroid is two thirds of the way from support 1 to the first
        ' point.
        RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

        For itr = 2 To actionCrossSection_Rows - 1

            l2 = actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1)
            l1 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            atr = atr + 1

        Next itr

        l2 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))
        l1 = (SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1))

        RadialForceTable(itr, jtr) = (l1 / 3) + l2

        totRFTCol4 = 0
        totRFTCol5 = 0

        ' Column 4 is area times distance to support 2 over the span, and column 5 the negated
        ' area times distance to support 1. Their sums become the slopes at supports 1 and 2.
        ' Example: a load giving 120 at 200 on a 500 span with one section gives areas 12,000 and
        ' 18,000, a column 4 total of 16,000 and a column 5 total of −14,000.
        For itr = 1 To actionCrossSection_Rows
            RadialForceTable(itr, 4) = (RadialForceTable(itr, 1) * RadialForceTable(itr, 2)) / (SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1))
            RadialForceTable(itr, 5) = -(RadialForceTable(itr, 1) * RadialForceTable(itr, 3)) / (SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1))
            totRFTCol4 = totRFTCol4 + RadialForceTable(itr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(itr, 5)
        Next


        ' The 1000 undoes the /1000 applied when the moments were stored. The result is divided by
        ' E × I_T and negated to give the rotation.
        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))


        rotationSupp1_XY = rotationSupp1_XY + totRFTCol4
        rotationSupp2_XY = rotationSupp2_XY + totRFTCol5

    End Sub


    ''' <summary>
    ''' Same table as calculateRotationRadialForceXY, built from column 1 (XZ) of
    ''' MomentLoadCrossSection with the roles of l1 and l2 swapped, and added to rotationSupp1_XZ
    ''' and rotationSupp2_XZ. It re-dimensions RadialForceTable, so the XY table is gone once this
    ''' runs.
    ''' </summary>
    Private Sub calculateRotationRadialForceXZ(loadIndex As Short)
        Dim itr As Short
        Dim jtr As Short
        Dim atr As Short
        Dim jitr As Short
        Dim shaftElementCount As Short
        Dim temp As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim dx As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim tempDist As Double


        shaftElementCount = frm.Shaft.Count

        actionCrossSection_Rows = (momentIndex * 2) + 2
        actionCrossSection_Cols = 5

        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = momentIndex + 1

        Dim actionCrossSection(dx, 3) As Double

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 1

        ''for sorting the element
        ''positions of moment
        jitr = 1
        For itr = 1 To shaftElementCount

            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1) And ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                ' Column 1 of MomentLoadCrossSection is the XZ plane.
                actionCrossSection(jtr, 2) = MomentLoadCrossSection(jtr - 1, 1)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ''add the load information to the cross sections
        atr = dx
        actionCrossSection(atr, 1) = LoadDistance_FromFirstElement(loadIndex)
        ' Moment under the load in the XZ plane.
        actionCrossSection(atr, 2) = MomentLoadCrossSection(momentIndex, 1)
        actionCrossSection(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        atr = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        itr = 1
        jtr = 1
        jitr = 1

        ' Here l2 is the stretch length and l1 the distance to support 2, the reverse of the XY
        ' routine.
        l2 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l2 * 0.5) / (MomentOfInertia(elementIndex) / I_T)


        For itr = 2 To actionCrossSection_Rows - 1
            If actionCrossSection(atr, 3) = 1 Then

                elementIndex = elementIndex + 1
            End If

            l2 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l2 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            itr = itr + 1

            RadialForceTable(itr, jtr) = (actionCrossSection(atr + 1, 2) * l2 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            atr = atr + 1

        Next itr

        If actionCrossSection(atr, 3) = 1 Then
            elementIndex = elementIndex + 1
        End If

        l2 = (SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1))

        RadialForceTable(itr, jtr) = (actionCrossSection(atr, 2) * l2 * 0.5) / (MomentOfInertia(elementIndex) / I_T)


        jtr = jtr + 1
        atr = 1

        itr = 1
        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1)
        l2 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        ' First triangle's centroid distance from support 2.
        RadialForceTable(itr, jtr) = (l2 / 3) + l1

        For itr = 2 To actionCrossSection_Rows - 1

            l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr + 1, 1)
            l2 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            RadialForceTable(itr, jtr) = ((l2 * 2) / 3) + l1

            itr = itr + 1

            RadialForceTable(itr, jtr) = (l2 / 3) + l1

            atr = atr + 1

        Next itr

        l1 = 0
        l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1)

        RadialForceTable(itr, jtr) = ((l2 * 2) / 3) + l1

        jtr = jtr + 1
        atr = 1

        itr = 1
        l1 = 0
        l2 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))

        RadialForceTable(itr, jtr) = ((l2 * 2) / 3) + l1

        For itr = 2 To actionCrossSection_Rows - 1

            l1 = actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1)
            l2 = (actionCrossSection(atr + 1, 1) - actionCrossSection(atr, 1))

            RadialForceTable(itr, jtr) = (l2 / 3) + l1

            itr = itr + 1

            RadialForceTable(itr, jtr) = ((l2 * 2) / 3) + l1

            atr = atr + 1

        Next itr

        l1 = (actionCrossSection(atr, 1) - SupportDistance_FromFirstElement(1))
        l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(atr, 1)

        RadialForceTable(itr, jtr) = (l2 / 3) + l1

        totRFTCol4 = 0
        totRFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            RadialForceTable(itr, 4) = (RadialForceTable(itr, 1) * RadialForceTable(itr, 2)) / (SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1))
            RadialForceTable(itr, 5) = -(RadialForceTable(itr, 1) * RadialForceTable(itr, 3)) / (SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1))
            totRFTCol4 = totRFTCol4 + RadialForceTable(itr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(itr, 5)
        Next

        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        ' The same 1000, E × I_T and sign handling as the XY routine.
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))

        rotationSupp1_XZ = rotationSupp1_XZ + totRFTCol4
        rotationSupp2_XZ = rotationSupp2_XZ + totRFTCol5

    End Sub

    ''This routine calculates the moment of bending moments (radial & other-than) between the supports
    Private Sub calculateMomentForBendingMoment()
        ' For each applied couple between or on the supports, the reactions are ±M × 1000 / span.
        ' The moment rises linearly from zero at support 1, drops by M at the couple and climbs
        ' back to zero at support 2. Example: M = 50 placed 200 into a 500 span gives 20 just
        ' before the couple, about −30 just after it and 0 at support 2.
        Dim elementCount As Short
        Dim loadCount As Short
        Dim momentRowCnt As Short

        ''shaft element count
        elementCount = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount

        ' Room for every interior boundary plus the points each couple adds.
        momentRowCnt = elementCount - 1 + (2 * loadCount) + 1

        ReDim MomentLoadCrossSection(momentRowCnt, 1)

        Dim momentCrossSectionLoadCount As Short

        Dim dist As Double
        Dim dist1 As Double
        Dim dist2 As Double
        Dim mT1 As Double
        Dim mT2 As Double
        Dim i1 As Short
        Dim i2 As Short
        Dim reactions(1, 1) As Double
        Dim MomentXYPlane As Double
        Dim MomentXZPlane As Double
        Dim I_T As Double

        dist1 = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ''minimum of element between bearing's
        I_T = LeastMOI_BetweenSupports(1, 2)

        For i1 = 1 To loadCount

            momentCrossSectionLoadCount = 0
            dist = LoadDistance_FromFirstElement(i1) - SupportDistance_FromFirstElement(1)
            dist2 = SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(i1)
            momentIndex = 0
            ' Unlike radial forces, a couple exactly on a support is included here.
            If dist >= 0 And dist2 >= 0 Then

                mT1 = LoadDistance_FromFirstElement(i1) - SupportDistance_FromFirstElement(1)
                ' Reaction share per unit offset: 1000 × M over the span, so the moment at offset
                ' x is MomentXYPlane × x / 1000.
                MomentXYPlane = ((frm.Shaft.Loads(i1).BendingMoment_XYPlane) * 1000) / dist1
                MomentXZPlane = ((frm.Shaft.Loads(i1).BendingMoment_XZPlane) * 1000) / dist1

                For i2 = 1 To elementCount - 1
                    If ElementDistance_FromFirstElement(i2) > SupportDistance_FromFirstElement(1) And ElementDistance_FromFirstElement(i2) < SupportDistance_FromFirstElement(2) Then

                        mT2 = ElementDistance_FromFirstElement(i2) - SupportDistance_FromFirstElement(1)

                        If mT2 > 0 Then
                            momentCrossSectionLoadCount = momentCrossSectionLoadCount + 1

                            ' Boundaries at or before the couple take the rising part. Those past
                            ' it also have 1000 × M subtracted, which drops them by M after the
                            ' /1000.
                            If mT2 <= mT1 Then
                                MomentLoadCrossSection(momentIndex, 0) = (MomentXYPlane * mT2) / 1000
                                MomentLoadCrossSection(momentIndex, 1) = (MomentXZPlane * mT2) / 1000
                            ElseIf mT2 > mT1 Then
                                MomentLoadCrossSection(momentIndex, 0) = ((MomentXYPlane * mT2) - (frm.Shaft.Loads(i1).BendingMoment_XYPlane * 1000)) / 1000
                                MomentLoadCrossSection(momentIndex, 1) = ((MomentXZPlane * mT2) - (frm.Shaft.Loads(i1).BendingMoment_XZPlane * 1000)) / 1000
                            End If

                            momentIndex = momentIndex + 1
                        End If

                    End If
                Next i2

                ' mT1 becomes the absolute position for the table routines, while the rows below
                ' use its offset from support 1.
                mT1 = LoadDistance_FromFirstElement(i1)

                MomentLoadCrossSection(momentIndex, 0) = (MomentXYPlane * (mT1 - SupportDistance_FromFirstElement(1))) / 1000

                MomentLoadCrossSection(momentIndex, 1) = (MomentXZPlane * (mT1 - SupportDistance_FromFirstElement(1))) / 1000
                momentCrossSectionLoadCount = momentCrossSectionLoadCount + 1

                momentIndex = momentIndex + 1

                ' A second point 0.001 past the couple holds the moment after the jump, so the
                ' diagram holds a step instead of a slope. The table routines skip the 0.001 gap.
                MomentLoadCrossSection(momentIndex, 0) = ((MomentXYPlane * (mT1 - SupportDistance_FromFirstElement(1) + 0.001)) - (frm.Shaft.Loads(i1).BendingMoment_XYPlane * 1000)) / 1000
                MomentLoadCrossSection(momentIndex, 1) = ((MomentXZPlane * (mT1 - SupportDistance_FromFirstElement(1) + 0.001)) - (frm.Shaft.Loads(i1).BendingMoment_XZPlane * 1000)) / 1000

                momentCrossSectionLoadCount = momentCrossSectionLoadCount + 1
                momentIndex = momentIndex + 1


                ' The last point is support 2, where the value works out to zero.
                MomentLoadCrossSection(momentIndex, 0) = ((MomentXYPlane * (dist1)) - (frm.Shaft.Loads(i1).BendingMoment_XYPlane * 1000)) / 1000
                MomentLoadCrossSection(momentIndex, 1) = ((MomentXZPlane * (dist1)) - (frm.Shaft.Loads(i1).BendingMoment_XZPlane * 1000)) / 1000

                ' momentCrossSectionLoadCount now counts the boundaries plus these three points.
                ' The XY and XZ routines size their tables from it.
                momentCrossSectionLoadCount = momentCrossSectionLoadCount + 1

                ' The couple table routines only fill MomentForceTable; the totals are taken here.
                ' Column 1 already carries the 1000 factor, so the totals are divided by E × I_T
                ' alone.
                Call calculateRotationBendingMomentXY(mT1, i1, momentCrossSectionLoadCount)

                totMFTCol4 = 0
                totMFTCol5 = 0

                For i2 = 1 To mftRows
                    totMFTCol4 = totMFTCol4 + MomentForceTable(i2, 4)
                    totMFTCol5 = totMFTCol5 + MomentForceTable(i2, 5)
                Next

                totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
                totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

                ' reactions(0, ·) gathers support 1 and reactions(1, ·) support 2, with column 0
                ' for XY and column 1 for XZ, across all couples.
                reactions(0, 0) = reactions(0, 0) + totMFTCol4
                reactions(1, 0) = reactions(1, 0) + totMFTCol5

                ' The XZ call re-dimensions MomentForceTable and resets mftRows, so the XY totals
                ' must be taken before it.
                Call calculateRotationBendingMomentXZ(mT1, i1, momentCrossSectionLoadCount)

                totMFTCol4 = 0
                totMFTCol5 = 0

                For i2 = 1 To mftRows
                    totMFTCol4 = totMFTCol4 + MomentForceTable(i2, 4)
                    totMFTCol5 = totMFTCol5 + MomentForceTable(i2, 5)
                Next

                totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
                totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

                reactions(0, 1) = reactions(0, 1) + totMFTCol4
                reactions(1, 1) = reactions(1, 1) + totMFTCol5

            End If
        Next i1

        ' Added onto the supports once, after every couple is done.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + reactions(0, 0)
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + reactions(0, 1)

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + reactions(1, 0)
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + reactions(1, 1)


    End Sub


    ''This routine calculates the moment of radial
    ''and non-radial forces between the supports
    Private Sub calculateRotationBendingMomentXY(ByVal loadDistance As Double, ByVal loadNumber As Short, ByVal distanceCounter As Short)
        ''********************************************************
        ''This Method calculates axial loading (i.e radial, axial),
        ''bending moment due to these loading
        ''********************************************************
        Dim elementCount As Short
        ' distanceCounter counts the diagram points: interior boundaries, the two couple points
        ' and support 2. The table gets 2 × (distanceCounter − 2) rows; for example, two
        ' boundaries give 5 points and 6 rows.
        Dim loadCount As Short
        Dim jitr As Short
        Dim itr As Short
        Dim jtr As Short
        Dim suppCount As Short
        Dim distance As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim atr As Short
        Dim dx As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim pitr As Short
        Dim F_T As Double
        Dim I_T As Double
        Dim tempDist As Double
        ' Declared locally, so this routine leaves the module-level elementIndex untouched.
        Dim elementIndex As Short


        ''shaft element count
        elementCount = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        suppCount = frm.Shaft.SupportCount

        distance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        mftRows = (distanceCounter - 2) * 2
        actionCrossSection_Rows = mftRows

        actionCrossSection_Cols = 5

        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = distanceCounter

        Dim actionCrossSection(dx, 3) As Double


        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 1

        For itr = 1 To elementCount - 1
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1) And ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                ' jtr − 1 matches the storage order of the boundary moments from
                ' calculateMomentForBendingMoment.
                actionCrossSection(jtr, 2) = MomentLoadCrossSection(jtr - 1, 0)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ''For load moment
        atr = jtr
        ' The couple point follows the boundaries. MomentLoadCrossSection(atr − 1, 0) lines up
        ' because the boundary rows were stored from index 0.
        actionCrossSection(atr, 1) = loadDistance
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 0)
        actionCrossSection(atr, 3) = 2
        atr = atr + 1


        ''insert second moment of load portion
        actionCrossSection(atr, 1) = loadDistance + 0.001
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 0)
        actionCrossSection(atr, 3) = 2

        atr = atr + 1

        actionCrossSection(atr, 1) = SupportDistance_FromFirstElement(2)
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 0)
        actionCrossSection(atr, 3) = 3

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        ' dx now walks the sorted points.
        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        itr = 1
        jtr = 1
        jitr = 1

        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        ' First stretch from support 1: one triangle, with 1000 times the moment, so the caller
        ' divides only by E × I_T.
        MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))


        For jitr = 2 To actionCrossSection_Rows - 1

            ' At the couple (type 2) the stretch runs from the point after the jump to the next
            ' point, so the 0.001 gap is skipped. dx then moves past both couple points.
            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            Else
                ' A boundary point moves to the next section before its stretch is tabulated.
                elementIndex = elementIndex + 1
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            End If

            jitr = jitr + 1

            If actionCrossSection(dx, 3) = 2 Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 2, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            End If

            If actionCrossSection(dx, 3) = 2 Then
                dx = dx + 2
            Else
                dx = dx + 1
            End If

        Next jitr

        ' Last stretch up to support 2. If the last visited point is the couple, the moment after
        ' the jump is used.
        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

        If (actionCrossSection(dx, 3) = 1) Then
            elementIndex = elementIndex + 1
            MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
        Else


            MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))

        End If

        itr = itr + 1
        dx = 1

        ''for radial load
        For jitr = 1 To actionCrossSection_Rows - 1

            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

            If jitr = 1 Then
                l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
            Else
                l1 = actionCrossSection(dx, 1) - actionCrossSection(dx - 1, 1)
            End If


            MomentForceTable(jitr, itr) = l2 + (l1 / 3)

            jitr = jitr + 1

            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 1, 1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            If (actionCrossSection(dx, 3) = 2) Then

                If (actionCrossSection(dx + 1, 3) = 2) Then
                    l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 2, 1)
                    l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                    MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)
                    dx = dx + 1
                Else
                    MomentForceTable(jitr, itr) = l2 + (l1 / 3)
                End If

            Else
                MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)
            End If

            dx = dx + 1

        Next jitr

        ''for load moment
        itr = itr + 1
        ' Column 3 holds the same centroids measured from support 1, starting with the first
        ' triangle at two thirds of the first stretch.
        dx = 1

        jitr = 1
        l2 = 0
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)

        For jitr = 2 To actionCrossSection_Rows - 1

            ' At the couple both rows are measured from the point after the jump, which matches
            ' the stretches chosen in column 1.
            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                l2 = actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(1)

            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

                l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

            End If
            MomentForceTable(jitr, itr) = l2 + (l1 / 3)

            jitr = jitr + 1

            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                l2 = actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(1)

            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

                l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

            End If
            MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)

            If (actionCrossSection(dx, 3) = 2) Then
                dx = dx + 2
            Else
                dx = dx + 1
            End If

        Next jitr

        l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

        MomentForceTable(jitr, itr) = l2 + (l1 / 3)

        jtr = jtr + 1

        ' Columns 4 and 5 are filled but not totalled here; calculateMomentForBendingMoment sums
        ' them over mftRows.
        For itr = 1 To actionCrossSection_Rows
            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / distance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / distance
        Next

    End Sub


    ''This routine calculates the moment of radial and
    ''non-radial forces between the supports
    Private Sub calculateRotationBendingMomentXZ(ByVal loadDistance As Double, ByVal loadNumber As Short, ByVal distanceCounter As Short)
        ''********************************************************
        ''This Method calculates axial loading (i.e radial, axial),
        ''bending moment due to these loading
        ''********************************************************
        ' This mirrors calculateRotationBendingMomentXY using the XZ moments (column 1). It resets
        ' mftRows and MomentForceTable, which the caller then totals for XZ.
        Dim elementCount As Short
        Dim loadCount As Short
        Dim jitr As Short
        Dim itr As Short
        Dim jtr As Short
        Dim suppCount As Short
        Dim distance As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim atr As Short
        Dim dx As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim pitr As Short
        Dim F_T As Double
        Dim I_T As Double
        Dim tempDist As Double
        ' Declared locally, as in the XY routine, so the module-level elementIndex is not moved.
        Dim elementIndex As Short

        ''shaft element count
        elementCount = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        suppCount = frm.Shaft.SupportCount

        distance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        mftRows = (distanceCounter - 2) * 2
        actionCrossSection_Rows = mftRows

        actionCrossSection_Cols = 5

        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = distanceCounter

        Dim actionCrossSection(dx, 3) As Double


        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 1

        For itr = 1 To elementCount - 1
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1) And ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                ' Column 1 of MomentLoadCrossSection holds the XZ moments.
                actionCrossSection(jtr, 2) = MomentLoadCrossSection(jtr - 1, 1)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ''For load moment
        atr = jtr
        actionCrossSection(atr, 1) = loadDistance
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 1)
        actionCrossSection(atr, 3) = 2
        atr = atr + 1


        ''insert second moment of load portion
        actionCrossSection(atr, 1) = loadDistance + 0.001
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 1)
        actionCrossSection(atr, 3) = 2

        atr = atr + 1

        actionCrossSection(atr, 1) = SupportDistance_FromFirstElement(2)
        actionCrossSection(atr, 2) = MomentLoadCrossSection(atr - 1, 1)
        actionCrossSection(atr, 3) = 3

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        dx = 1


        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        itr = 1
        jtr = 1
        jitr = 1

        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))


        For jitr = 2 To actionCrossSection_Rows - 1

            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            Else
                elementIndex = elementIndex + 1
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            End If

            jitr = jitr + 1

            If actionCrossSection(dx, 3) = 2 Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 2, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
            End If

            If actionCrossSection(dx, 3) = 2 Then
                dx = dx + 2
            Else
                dx = dx + 1
            End If

        Next jitr

        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

        If (actionCrossSection(dx, 3) = 1) Then
            elementIndex = elementIndex + 1
            MomentForceTable(jitr, itr) = (actionCrossSection(dx, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))
        Else


            MomentForceTable(jitr, itr) = (actionCrossSection(dx + 1, 2) * l1 * 1000) / (2 * (MomentOfInertia(elementIndex) / I_T))

        End If

        itr = itr + 1
        dx = 1

        ''for radial load
        For jitr = 1 To actionCrossSection_Rows - 1

            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

            If jitr = 1 Then
                l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
            Else
                l1 = actionCrossSection(dx, 1) - actionCrossSection(dx - 1, 1)
            End If


            MomentForceTable(jitr, itr) = l2 + (l1 / 3)

            jitr = jitr + 1

            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 1, 1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            If (actionCrossSection(dx, 3) = 2) Then

                If (actionCrossSection(dx + 1, 3) = 2) Then
                    l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 2, 1)
                    l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                    MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)
                    dx = dx + 1
                Else
                    MomentForceTable(jitr, itr) = l2 + (l1 / 3)
                End If

            Else
                MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)
            End If

            dx = dx + 1

        Next jitr

        ''for load moment
        itr = itr + 1
        dx = 1

        jitr = 1
        l2 = 0
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)

        For jitr = 2 To actionCrossSection_Rows - 1

            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                l2 = actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(1)

            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

                l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

            End If
            MomentForceTable(jitr, itr) = l2 + (l1 / 3)

            jitr = jitr + 1

            If (actionCrossSection(dx, 3) = 2) Then
                l1 = actionCrossSection(dx + 2, 1) - actionCrossSection(dx + 1, 1)

                l2 = actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(1)

            Else
                l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

                l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

            End If
            MomentForceTable(jitr, itr) = l2 + ((l1 * 2) / 3)

            If (actionCrossSection(dx, 3) = 2) Then
                dx = dx + 2
            Else
                dx = dx + 1
            End If

        Next jitr

        l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        l1 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)

        MomentForceTable(jitr, itr) = l2 + (l1 / 3)

        jtr = jtr + 1

        For itr = 1 To actionCrossSection_Rows
            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / distance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / distance
        Next

    End Sub

    ''This routine returns total moment due to weight that falls between seat element of support number
    Private Function getMomentDueToWeight_InBetweenUDL(ByVal xDistance As Double, ByVal temporaryReaction As Double, ByVal mSupportNumber As Short, ByVal nSupportNumber As Short) As Double
        ' Returns the bending moment at xDistance past support mSupportNumber, divided by 1000. It
        ' is temporaryReaction times xDistance minus the weight moments of the shaft lying between
        ' the support and the section. It finds the element holding the section, then the
        ' section's offset inside it, then subtracts the whole stretches before it and the
        ' part-element under the section.
        Dim itr As Short
        Dim jtr As Short
        Dim atr As Short
        Dim shaftElementCount As Short
        Dim shaftLength As Double
        Dim cumulativeModulus As Double
        Dim multiplicationFactor As Double

        Dim TotalMomentOfWeights
        Dim Reaction
        Dim MomentDueToWeight As Double


        Dim momentDueToReaction As Double
        Dim totalMomentDueWeight As Double
        Dim startingElementNumber As Short
        Dim xDist As Double
        Dim x_Distance As Double
        Dim shaftLength_First As Double

        shaftElementCount = frm.Shaft.Count

        shaftLength = 0
        xDist = 0

        ' shaftLength_First starts at the start of the support's element and grows by one element
        ' per pass, so it holds the end position of element itr.
        If frm.Shaft.Supports(mSupportNumber).ElementNumber = 1 Then
            shaftLength_First = 0
        Else
            shaftLength_First = ElementDistance_FromFirstElement(frm.Shaft.Supports(mSupportNumber).ElementNumber - 1)
        End If

        startingElementNumber = 0

        For itr = frm.Shaft.Supports(mSupportNumber).ElementNumber To shaftElementCount
            If itr = 1 Then
                shaftLength_First = shaftLength_First + (frm.Shaft.Item(itr).Length * 1000)
            Else
                shaftLength_First = shaftLength_First + (frm.Shaft.Item(itr).Length * 1000)
            End If

            ' The first element whose end reaches the section becomes the starting element. If
            ' none does, startingElementNumber stays 0.
            If xDistance + SupportDistance_FromFirstElement(mSupportNumber) <= shaftLength_First Then
                startingElementNumber = itr
                Exit For
            End If
        Next

        ' When the section lies beyond the support's element, x_Distance is its offset from the
        ' start of its own element: xDistance minus the span part of the support's element and any
        ' whole elements between. Example: a support 30 into a 100 element, a next element of 200
        ' and xDistance 120 take 70 off, so x_Distance = 50.
        If startingElementNumber <> frm.Shaft.Supports(mSupportNumber).ElementNumber Then
            shaftLength = 0

            For itr = frm.Shaft.Supports(mSupportNumber).ElementNumber To startingElementNumber - 1
                If itr = frm.Shaft.Supports(mSupportNumber).ElementNumber Then
                    shaftLength = shaftLength + ((frm.Shaft.Item(itr).Length * 1000)) - (frm.Shaft.Supports(mSupportNumber).SupportDistance * 1000)
                Else
                    shaftLength = shaftLength + ((frm.Shaft.Item(itr).Length * 1000))
                End If
            Next
            x_Distance = xDistance - shaftLength
        Else
            x_Distance = xDistance
        End If

        ' The reaction's moment is R × x. The part-element under the section adds w × x'² / 2
        ' about the section.
        momentDueToReaction = temporaryReaction * xDistance
        MomentDueToWeight = UnitWeight(startingElementNumber) * x_Distance * (x_Distance / 2)

        ''Total shaft length
        shaftLength_First = 0
        If startingElementNumber <> 1 Then
            shaftLength_First = shaftLength_First + shaftLength
        End If

        totalMomentDueWeight = 0

        Dim modControl As Short
        modControl = mSupportNumber

        ' Each span part before the starting element adds w × length × lever arm. The arm is half
        ' the part, plus x_Distance, plus the whole elements lying between the part and the
        ' starting element.
        For itr = frm.Shaft.Supports(mSupportNumber).ElementNumber To startingElementNumber - 1
            If itr = frm.Shaft.Supports(mSupportNumber).ElementNumber Then
                xDist = 0
            End If

            ' On the support's own element only the part after the support counts. modControl then
            ' moves on, so later elements are taken whole unless they carry the second support.
            If frm.Shaft.Supports(modControl).ElementNumber = itr Then

                If modControl = mSupportNumber Then
                    shaftLength = (frm.Shaft.Item(itr).Length * 1000) - (frm.Shaft.Supports(modControl).SupportDistance * 1000)

                ElseIf modControl = nSupportNumber Then
                    shaftLength = (frm.Shaft.Supports(modControl).SupportDistance * 1000)
                End If

                modControl = modControl + 1
            Else
                shaftLength = frm.Shaft.Item(itr).Length * 1000
            End If


            If itr <> 1 Then
                xDist = xDist + shaftLength
            End If

            cumulativeModulus = 0

            ' Sums the lengths of the elements strictly between itr and the starting element.
            For jtr = itr To startingElementNumber
                If jtr <> itr And jtr <> startingElementNumber Then
                    cumulativeModulus = cumulativeModulus + (frm.Shaft.Item(jtr).Length * 1000)
                End If
            Next

            totalMomentDueWeight = totalMomentDueWeight + (UnitWeight(itr) * shaftLength * ((shaftLength / 2) + x_Distance + cumulativeModulus))

        Next

        Dim finalMoment As Double

        ' Continuing the example with w = 0.1 on both elements and R = 100: 100 × 120 − 0.1 × 70 ×
        ' (35 + 50) − 0.1 × 50 × 25 = 12,000 − 595 − 125 = 11,280, returned as 11.28.
        finalMoment = ((momentDueToReaction - totalMomentDueWeight - MomentDueToWeight) / 1000)

        getMomentDueToWeight_InBetweenUDL = finalMoment

    End Function


    ''This routine calculates and returns the maximum of moment of weight that's defined in between the support points
    Private Function findMaximumMomentDueToWeight(ByVal dist1 As Double, ByVal dist2 As Double, ByVal mSupportNumber As Short, ByVal nSupportNumber As Short) As Double
        ' dist1 and dist2 are offsets in mm from support mSupportNumber and are used as indices
        ' into the per-millimetre array. itr is Short, so offsets past 32,767 overflow and the
        ' error goes on to the caller.
        Dim itr As Short
        Dim maxMoment As Double

        ' Starting from 0 means only positive moments can win, and the result is 0 when none is
        ' positive.
        maxMoment = 0

        ' The Double bounds are converted to the Short counter, so fractional offsets are rounded
        ' to whole-millimetre indices.
        For itr = dist1 To dist2
            If arrMomentDueToWeightUDL(itr) > maxMoment Then
                maxMoment = arrMomentDueToWeightUDL(itr)
                MaxMomentAt_X = itr
            End If
        Next itr

        ' Turns the winning index back into an absolute position.
        MaxMomentAt_X = MaxMomentAt_X + SupportDistance_FromFirstElement(mSupportNumber)


        findMaximumMomentDueToWeight = maxMoment

    End Function


    ''' <summary>
    ''' Handles radial loads before support 1. For each, support 2 carries F × (negative offset) /
    ''' span and support 1 the rest, so inside the span the moment runs linearly from F × offset /
    ''' 1000 at support 1 to zero at support 2. Example: 1000 placed 100 before support 1 on a 500
    ''' span gives reactions 1200 and −200, −100 at support 1 and −60 at 200 into the span.
    ''' </summary>
    Private Sub OverHangInitialMoment_RadialForce()
        Dim itr As Short
        Dim jtr As Short
        Dim elementCount As Short
        Dim loadCount As Short
        Dim supportCount As Short


        Dim supportNumber As Short
        Dim shaftAxis As Double
        Dim secondAxis As Double

        Dim reaction As Double
        Dim totalMomentXY As Double
        Dim totalMomentXZ As Double
        Dim actionCount As Short
        Dim bearing_Distance As Double

        Dim reaction_Atsupports(,) As Double

        elementCount = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount

        bearing_Distance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ' Room for the boundaries of one load at a time; the array is reused across loads.
        ReDim MomentLoadCrossSection(elementCount + loadCount, 1)
        ReDim reaction_Atsupports(supportCount, 2)

        rotationSupp1_XY = 0
        rotationSupp1_XZ = 0
        rotationSupp2_XY = 0
        rotationSupp2_XZ = 0

        actionCount = 0

        For itr = 1 To loadCount
            actionCount = 0
            momentIndex = 0

            shaftAxis = LoadDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)
            secondAxis = SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(itr)

            ' Only loads before support 1, with a negative offset, are taken; reaction then holds
            ' that offset.
            If shaftAxis < 0 Then
                If shaftAxis < 0 Then
                    reaction = shaftAxis
                ElseIf secondAxis < 0 Then
                    reaction = secondAxis
                End If

                ' The negative offset makes support 2's share negative, so support 1 carries more
                ' than the load itself.
                reaction_Atsupports(2, 1) = (frm.Shaft.Loads(itr).RadialForce_XYPlane * reaction) / bearing_Distance
                reaction_Atsupports(2, 2) = (frm.Shaft.Loads(itr).RadialForce_XZPlane * reaction) / bearing_Distance

                ''find force magnitude over bearing A (i.e common reaction force)
                reaction_Atsupports(1, 1) = frm.Shaft.Loads(itr).RadialForce_XYPlane - reaction_Atsupports(2, 1)
                reaction_Atsupports(1, 2) = frm.Shaft.Loads(itr).RadialForce_XZPlane - reaction_Atsupports(2, 2)

                ''its -1 is to avoid array out of bound
                For jtr = 1 To elementCount - 1
                    shaftAxis = ElementDistance_FromFirstElement(jtr)
                    ' Boundaries are kept only when they lie past the load and inside the span.
                    If ElementDistance_FromFirstElement(jtr) - LoadDistance_FromFirstElement(itr) > 0 Then
                        If ((shaftAxis > SupportDistance_FromFirstElement(1)) And (shaftAxis < SupportDistance_FromFirstElement(2))) Then

                            ' Load moment −F × (x − a) plus support 1's reaction × (x − support
                            ' 1), both divided by 1000.
                            MomentLoadCrossSection(momentIndex, 0) = (-(frm.Shaft.Loads(itr).RadialForce_XYPlane * (shaftAxis - LoadDistance_FromFirstElement(itr)))) / 1000
                            MomentLoadCrossSection(momentIndex, 1) = (-(frm.Shaft.Loads(itr).RadialForce_XZPlane * (shaftAxis - LoadDistance_FromFirstElement(itr)))) / 1000

                            If Not (ElementDistance_FromFirstElement(jtr) < SupportDistance_FromFirstElement(1)) Then
                                MomentLoadCrossSection(momentIndex, 0) = MomentLoadCrossSection(momentIndex, 0) + (reaction_Atsupports(1, 1) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000
                                MomentLoadCrossSection(momentIndex, 1) = MomentLoadCrossSection(momentIndex, 1) + (reaction_Atsupports(1, 2) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000
                            End If

                            actionCount = actionCount + 1
                            momentIndex = momentIndex + 1

                        End If
                    End If
                Next jtr

                ' Moment at support 1 from the overhang load, F × offset / 1000. The table
                ' routines add it as the point at support 1.
                momentSupportXY = (frm.Shaft.Loads(itr).RadialForce_XYPlane * reaction) / 1000
                momentSupportXZ = (frm.Shaft.Loads(itr).RadialForce_XZPlane * reaction) / 1000

                Call calculateOverHangInitialRotation_RadialForceXY(reaction, itr, actionCount)
                Call calculateOverHangInitialRotation_RadialForceXZ(reaction, itr, actionCount)

            End If
        Next

        ' The stage's sums are added onto the supports once, after all overhang loads.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + rotationSupp1_XY
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + rotationSupp1_XZ

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + rotationSupp2_XY
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + rotationSupp2_XZ

    End Sub

    ''' <summary>
    ''' Builds the moment-area table for one load before support 1 in the XY plane. The points are
    ''' the span boundaries past the load plus support 1 carrying momentSupportXY, sorted by
    ''' position, so the diagram starts from a nonzero value at support 1. Every stretch gives two
    ''' triangles except the last, to support 2, which gives one.
    ''' </summary>
    Private Sub calculateOverHangInitialRotation_RadialForceXY(loadDistance As Double, loadIndex As Short, distCnt As Short)
        Dim shaftElementCount As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim shaft_length As Double
        Dim itr As Short
        Dim jtr As Short
        Dim temp As Double
        Dim jitr As Double
        Dim atr As Short
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim Li As Double
        Dim L2 As Double
        Dim L1 As Double
        Dim dx As Double
        Dim I_T As Double
        Dim F_T As Double
        Dim Cross_Section_Load(,) As Double
        Dim reaction_Atsupports(,) As Double


        shaftElementCount = frm.Shaft.Count

        loadCount = frm.Shaft.LoadCount

        supportsCount = frm.Shaft.SupportCount

        shaft_length = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ' momentIndex + 1 points (boundaries plus support 1) give two rows per stretch between
        ' them and one for the stretch to support 2: 1 + 2 × momentIndex. Example: one boundary
        ' gives 3 rows.
        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1

        ReDim Cross_Section_Load(dx, 3)

        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCount - 1
            ' Boundaries past the load and inside the span, stored with their moments in storage
            ' order.
            If ElementDistance_FromFirstElement(itr) - LoadDistance_FromFirstElement(loadIndex) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                 (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then

                    Cross_Section_Load(jtr + 1, 1) = ElementDistance_FromFirstElement(itr)
                    Cross_Section_Load(jtr + 1, 2) = MomentLoadCrossSection(jtr, 0)
                    Cross_Section_Load(jtr + 1, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        '' For force and Moment
        atr = jtr + 1
        ' Support 1 takes the slot after the boundaries. Sorting moves it to the front, since it
        ' has the smallest position.
        Cross_Section_Load(atr, 1) = SupportDistance_FromFirstElement(1)
        Cross_Section_Load(atr, 2) = momentSupportXY
        Cross_Section_Load(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    ''swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        Dim btr As Short

        itr = 1
        dx = 1

        ' Starting section, chosen the same way as in the between-support tables.
        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        jtr = 1
        ''For supports
        'Where Li = Ti+1 - Ti
        For jitr = 1 To actionCrossSection_Rows - 1
            Li = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)
            jitr = jitr + 1

            'For load

            'Where Li = Ti+1 - Ti
            Li = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx + 1, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            dx = dx + 1
            elementIndex = elementIndex + 1

        Next jitr

        ' The closing triangle from the last point to support 2, where the moment is zero.
        Li = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)

        RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)

        jtr = jtr + 1
        dx = 1

        'for each linearly varying loads
        For jitr = 1 To actionCrossSection_Rows - 1
            ' Column 2: distances from support 2. The start-peak triangle sits two thirds of the
            ' stretch from its end, plus the distance from that end to support 2.
            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            '< For supports >
            RadialForceTable(jitr, jtr) = ((L1 * 2) / 3) + L2
            jitr = jitr + 1

            ' For load
            RadialForceTable(jitr, jtr) = (L1 / 3) + L2
            dx = dx + 1

        Next jitr

        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)


        ' The last triangle peaks at its start, so its centroid is two thirds of its stretch from
        ' support 2.
        RadialForceTable(jitr, jtr) = ((L1 * 2) / 3)

        jtr = jtr + 1
        dx = 1


        'for each linearly varying loads
        For jitr = 1 To actionCrossSection_Rows - 1
            ' Column 3: the same centroids measured from support 1.
            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            '< For supports >
            RadialForceTable(jitr, jtr) = (L1 / 3) + L2
            jitr = jitr + 1

            ' For load
            RadialForceTable(jitr, jtr) = ((L1 * 2) / 3) + L2
            dx = dx + 1

        Next jitr

        L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)

        RadialForceTable(jitr, jtr) = (L1 / 3) + L2

        jtr = jtr + 1

        totRFTCol4 = 0
        totRFTCol5 = 0

        ' Column 4 weights each area by its distance to support 2 and column 5 by its distance to
        ' support 1, both over the span.
        For jitr = 1 To actionCrossSection_Rows
            RadialForceTable(jitr, 4) = (RadialForceTable(jitr, 1) * RadialForceTable(jitr, 2)) / shaft_length
            RadialForceTable(jitr, 5) = -(RadialForceTable(jitr, 1) * RadialForceTable(jitr, 3)) / shaft_length

            totRFTCol4 = totRFTCol4 + RadialForceTable(jitr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(jitr, 5)
        Next

        ' The 1000 factor, the division by E × I_T and the sign change match the between-support
        ' radial tables.
        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))


        ''''''''''''''''''''''''''''
        '' This  is not necessary
        ''''''''''''''''''''''''''''
        ReDim reaction_Atsupports(supportsCount, 1)

        reaction_Atsupports(0, 0) = totRFTCol4
        reaction_Atsupports(1, 0) = totRFTCol5

        Dim d1 As Double, dx1 As Double, supportkindex As Short

        d1 = ElementDistance_FromFirstElement(1)
        dx1 = 0

        ''inner Limit
        For itr = 1 To shaftElementCount
            If SupportDistance_FromFirstElement(1) <= d1 Then
                dx1 = itr
                Exit For
            Else
                d1 = d1 + ElementDistance_FromFirstElement(itr)
                dx1 = dx1 + 1
            End If
        Next


        ' Added to the XY sums, which OverHangInitialMoment_RadialForce passes to the supports
        ' after all loads.
        rotationSupp1_XY = rotationSupp1_XY + totRFTCol4
        rotationSupp2_XY = rotationSupp2_XY + totRFTCol5

    End Sub

    ''' <summary>
    ''' Mirror of the XY routine that uses column 1 of MomentLoadCrossSection and momentSupportXZ
    ''' and adds to rotationSupp1_XZ and rotationSupp2_XZ. It re-dimensions RadialForceTable, so it
    ''' must run after the XY routine has finished with it.
    ''' </summary>
    Private Sub calculateOverHangInitialRotation_RadialForceXZ(loadDistance As Double, loadIndex As Short, distCnt As Short)
        Dim shaftElementCount As Double
        Dim loadCount As Double
        Dim supportsCount As Double
        Dim shaft_length As Double
        Dim itr As Short
        Dim jtr As Short
        Dim temp As Double
        Dim jitr As Double
        Dim atr As Short
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim Li As Double
        Dim L2 As Double
        Dim L1 As Double
        Dim dx As Double
        Dim I_T As Double
        Dim F_T As Double
        Dim Cross_Section_Load(,) As Double
        Dim reaction_Atsupports(,) As Double


        shaftElementCount = frm.Shaft.Count

        loadCount = frm.Shaft.LoadCount

        supportsCount = frm.Shaft.SupportCount

        shaft_length = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1

        ReDim Cross_Section_Load(dx, 3)

        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jtr = 0

        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCount - 1
            If ElementDistance_FromFirstElement(itr) - LoadDistance_FromFirstElement(loadIndex) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                 (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then

                    Cross_Section_Load(jtr + 1, 1) = ElementDistance_FromFirstElement(itr)
                    ' Column 1 holds the XZ moments for the same boundaries.
                    Cross_Section_Load(jtr + 1, 2) = MomentLoadCrossSection(jtr, 1)
                    Cross_Section_Load(jtr + 1, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        atr = jtr + 1
        ''FOR FORCE AND MOMENT
        Cross_Section_Load(atr, 1) = SupportDistance_FromFirstElement(1)
        ' Support 1 carries the XZ moment from the overhang load.
        Cross_Section_Load(atr, 2) = momentSupportXZ
        Cross_Section_Load(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    ''swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        Dim btr As Short

        itr = 1
        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)


        jtr = 1
        ''For supports
        'Where Li = Ti+1 - Ti
        For jitr = 1 To actionCrossSection_Rows - 1

            Li = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)
            jitr = jitr + 1

            'For load
            Li = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx + 1, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            dx = dx + 1
            elementIndex = elementIndex + 1
        Next jitr

        Li = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)

        RadialForceTable(jitr, jtr) = (Cross_Section_Load(dx, 2) * Li * 0.5) / (MomentOfInertia(elementIndex) / I_T)

        jtr = jtr + 1
        dx = 1

        'for each linearly varying loads
        For jitr = 1 To actionCrossSection_Rows - 1

            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            '< For supports >
            RadialForceTable(jitr, jtr) = ((L1 * 2) / 3) + L2
            jitr = jitr + 1

            ' For load
            RadialForceTable(jitr, jtr) = (L1 / 3) + L2
            dx = dx + 1

        Next jitr

        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)


        RadialForceTable(jitr, jtr) = ((L1 * 2) / 3)

        jtr = jtr + 1
        dx = 1

        'for each linearly varying loads
        For jitr = 1 To actionCrossSection_Rows - 1

            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            '< For supports >
            RadialForceTable(jitr, jtr) = (L1 / 3) + L2
            jitr = jitr + 1

            ' For load
            RadialForceTable(jitr, jtr) = ((L1 * 2) / 3) + L2
            dx = dx + 1

        Next jitr

        L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)


        RadialForceTable(jitr, jtr) = (L1 / 3) + L2

        jtr = jtr + 1


        totRFTCol4 = 0
        totRFTCol5 = 0

        For jitr = 1 To actionCrossSection_Rows
            RadialForceTable(jitr, 4) = (RadialForceTable(jitr, 1) * RadialForceTable(jitr, 2)) / shaft_length
            RadialForceTable(jitr, 5) = -((RadialForceTable(jitr, 1) * RadialForceTable(jitr, 3)) / shaft_length)

            totRFTCol4 = totRFTCol4 + RadialForceTable(jitr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(jitr, 5)
        Next

        ' Same scaling and sign handling as the XY routine.
        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))

        ''''''''''''''''''''''''''''
        '' This  is not necessary
        ''''''''''''''''''''''''''''
        ReDim reaction_Atsupports(supportsCount, 1)

        reaction_Atsupports(0, 0) = totRFTCol4
        reaction_Atsupports(1, 0) = totRFTCol5

        Dim d1 As Double, dx1 As Double, supportkindex As Short

        d1 = ElementDistance_FromFirstElement(1)
        dx1 = 0

        ''inner Limit
        For itr = 1 To shaftElementCount
            If SupportDistance_FromFirstElement(1) <= d1 Then
                dx1 = itr
                Exit For
            Else
                d1 = d1 + ElementDistance_FromFirstElement(itr)
                dx1 = dx1 + 1
            End If
        Next

        rotationSupp1_XZ = rotationSupp1_XZ + totRFTCol4
        rotationSupp2_XZ = rotationSupp2_XZ + totRFTCol5
    End Sub

    ''' <summary>
    ''' Handles couples before support 1. The reactions ∓M × 1000 / span make the span moment run
    ''' linearly from −M at support 1 to zero at support 2. Example: M = 50 on a 500 span gives −50
    ''' at support 1 and −30 at 200 into the span.
    ''' </summary>
    Private Sub OverHangInitialMoment_BendingMoment()
        Dim itr As Short
        Dim jtr As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim elementCount As Short
        Dim reaction_Atsupports(,) As Double
        Dim momentCnt As Short
        Dim bearingDistance As Double
        Dim shaft_Axis1 As Double
        Dim shaft_Axis2 As Double
        Dim reaction As Double
        Dim enactionCnt As Short
        Dim secondAxis As Double
        Dim supportNumber As Short
        Dim shaftAxis As Double
        Dim totalMIX As Double
        Dim totalMIZ As Double

        loadCount = frm.Shaft.LoadCount
        supportsCount = frm.Shaft.SupportCount
        elementCount = frm.Shaft.Count

        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ReDim MomentLoadCrossSection(elementCount + loadCount, 1)
        ReDim reaction_Atsupports(supportsCount, 2)

        rotationSupp1_XY = 0
        rotationSupp2_XY = 0
        rotationSupp1_XZ = 0
        rotationSupp2_XZ = 0

        enactionCnt = 0

        For itr = 1 To loadCount
            enactionCnt = 0
            momentIndex = 0

            ''Find the distance between shaft element position and the load
            shaft_Axis1 = LoadDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)
            shaft_Axis2 = SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(itr)

            ' Only couples before support 1 are taken; reaction holds the negative offset.
            If shaft_Axis1 < 0 Then
                If shaft_Axis1 < 0 Then
                    reaction = shaft_Axis1
                ElseIf shaft_Axis2 < 0 Then
                    reaction = shaft_Axis2
                End If


                ' Support 2 takes −1000 × M over the span and support 1 the opposite, so the two
                ' reactions form a couple that balances M.
                reaction_Atsupports(2, 1) = -((frm.Shaft.Loads(itr).BendingMoment_XYPlane * 1000)) / bearingDistance
                reaction_Atsupports(2, 2) = -((frm.Shaft.Loads(itr).BendingMoment_XZPlane * 1000)) / bearingDistance

                reaction_Atsupports(1, 1) = -reaction_Atsupports(2, 1)
                reaction_Atsupports(1, 2) = -reaction_Atsupports(2, 2)

                'for each element defined in the shaft before the support
                For jtr = 1 To elementCount - 1
                    shaftAxis = ElementDistance_FromFirstElement(jtr)
                    If shaftAxis - LoadDistance_FromFirstElement(itr) > 0 Then
                        If shaftAxis > SupportDistance_FromFirstElement(1) And shaftAxis < SupportDistance_FromFirstElement(2) Then
                            ' Each boundary starts from −M and gains support 1's reaction times
                            ' its offset from support 1, over 1000.
                            MomentLoadCrossSection(momentIndex, 0) = -frm.Shaft.Loads(itr).BendingMoment_XYPlane
                            MomentLoadCrossSection(momentIndex, 1) = -frm.Shaft.Loads(itr).BendingMoment_XZPlane

                            If Not (ElementDistance_FromFirstElement(jtr) < SupportDistance_FromFirstElement(1)) Then
                                MomentLoadCrossSection(momentIndex, 0) = MomentLoadCrossSection(momentIndex, 0) + (reaction_Atsupports(1, 1) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000
                                MomentLoadCrossSection(momentIndex, 1) = MomentLoadCrossSection(momentIndex, 1) + (reaction_Atsupports(1, 2) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000
                            End If

                            enactionCnt = enactionCnt + 1
                            momentIndex = momentIndex + 1

                        End If
                    End If
                Next jtr

                ' The support point carries −M.
                momentSupportXY = -frm.Shaft.Loads(itr).BendingMoment_XYPlane
                momentSupportXZ = -frm.Shaft.Loads(itr).BendingMoment_XZPlane

                Call calculateOverHangInitialRotation_BendingMomentXY(reaction, 1, itr, enactionCnt)
                Call calculateOverHangInitialRotation_BendingMomentXZ(reaction, 1, itr, enactionCnt)

            End If
        Next


        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + rotationSupp1_XY
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + rotationSupp1_XZ

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + rotationSupp2_XY
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + rotationSupp2_XZ

    End Sub

    ''' <summary>
    ''' Moment-area table for one couple before support 1 in the XY plane. The points are the span
    ''' boundaries past the couple plus support 1 at −M, laid out like the radial overhang table.
    ''' Column 1 carries the 1000 factor, so the final division is by E × I_T alone.
    ''' </summary>
    Private Sub calculateOverHangInitialRotation_BendingMomentXY(ByVal loadDistance As Double, ByVal loadCnt As Short, ByVal loadNumber As Short, ByVal distCnt As Short)
        Dim itr As Short
        Dim jtr As Short

        Dim shaftElementCnt As Short
        Dim loadCount As Short
        Dim supportCount As Short
        Dim bearingDistance As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim Li As Double
        Dim dx As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim jitr As Short
        Dim atr As Short
        Dim Cross_Section_Load(,) As Double

        shaftElementCnt = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ' mftRows = 1 + 2 × distCnt. Example: one boundary gives 3 rows.
        mftRows = 1 + (distCnt * 2)
        actionCrossSection_Rows = mftRows
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim Cross_Section_Load(dx, 3)
        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jitr = 0
        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt
            If ElementDistance_FromFirstElement(itr) - LoadDistance_FromFirstElement(loadNumber) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then
                    jitr = jitr + 1
                    Cross_Section_Load(jitr, 1) = ElementDistance_FromFirstElement(itr)
                    Cross_Section_Load(jitr, 2) = MomentLoadCrossSection(jtr, 0)
                    Cross_Section_Load(jitr, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        ' Support 1 goes in the next free slot, or replaces the last one when every slot already
        ' holds a boundary.
        If jitr = dx Then
            jtr = jitr
        Else
            jtr = jitr + 1
        End If

        ' For Force and Moment
        Cross_Section_Load(jtr, 1) = SupportDistance_FromFirstElement(1)
        Cross_Section_Load(jtr, 2) = momentSupportXY
        Cross_Section_Load(jtr, 3) = 2

        'then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    'swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        '''''''''''''''''''''''''''''''''''''''''
        ''Moment calculation ends here
        '''''''''''''''''''''''''''''''''''''''''

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        dx = 1
        I_T = LeastMOI_BetweenSupports(1, 2)

        jitr = 1
        jtr = 1
        ''for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            ' Each pass writes the triangles under the stretch's start and end moments and then
            ' moves elementIndex to the next section.
            MomentForceTable(itr, jitr) = (Cross_Section_Load(dx, 2) * 1000 * (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))

            itr = itr + 1

            ' For load
            MomentForceTable(itr, jitr) = (Cross_Section_Load(dx + 1, 2) * 1000 * (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))
            dx = dx + 1
            elementIndex = elementIndex + 1

        Next itr

        ' The closing triangle from the last point to support 2.
        MomentForceTable(itr, jitr) = (Cross_Section_Load(dx, 2) * 1000 * (SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))
        jitr = jitr + 1
        dx = 1

        'for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            ' Column 2: distances from support 2, as in the radial overhang table.
            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            ' For supports
            MomentForceTable(itr, jitr) = ((L1 * 2) / 3) + L2
            itr = itr + 1

            ' For load
            MomentForceTable(itr, jitr) = (L1 / 3) + L2
            dx = dx + 1

        Next itr

        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)


        MomentForceTable(itr, jitr) = ((L1 * 2) / 3)

        jitr = jitr + 1
        dx = 1

        ''for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            ' Column 3: distances from support 1.
            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            ''for supports
            MomentForceTable(itr, jitr) = (L1 / 3) + L2
            itr = itr + 1

            'for load
            MomentForceTable(itr, jitr) = ((L1 * 2) / 3) + L2
            dx = dx + 1

        Next itr

        L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)

        MomentForceTable(itr, jitr) = (L1 / 3) + L2

        totMFTCol4 = 0
        totMFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / bearingDistance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / bearingDistance

            totMFTCol4 = totMFTCol4 + MomentForceTable(itr, 4)
            totMFTCol5 = totMFTCol5 + MomentForceTable(itr, 5)
        Next

        ' No extra 1000 here, since column 1 already holds it.
        totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
        totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

        rotationSupp1_XY = rotationSupp1_XY + totMFTCol4
        rotationSupp2_XY = rotationSupp2_XY + totMFTCol5

    End Sub


    ''' <summary>
    ''' Mirror of the XY couple table that uses column 1 of MomentLoadCrossSection and
    ''' momentSupportXZ, and adds to the XZ sums.
    ''' </summary>
    Private Sub calculateOverHangInitialRotation_BendingMomentXZ(ByVal loadDistance As Double, ByVal loadCnt As Short, ByVal loadNumber As Short, ByVal distCnt As Short)
        Dim itr As Short
        Dim jtr As Short

        Dim shaftElementCnt As Short
        Dim loadCount As Short
        Dim supportCount As Short
        Dim bearingDistance As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim Li As Double
        Dim dx As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim jitr As Short
        Dim atr As Short
        Dim Cross_Section_Load(,) As Double

        shaftElementCnt = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        mftRows = 1 + (distCnt * 2)
        actionCrossSection_Rows = mftRows
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim Cross_Section_Load(dx, 3)
        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jitr = 0
        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt
            If ElementDistance_FromFirstElement(itr) - LoadDistance_FromFirstElement(loadNumber) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then
                    jitr = jitr + 1
                    Cross_Section_Load(jitr, 1) = ElementDistance_FromFirstElement(itr)
                    ' XZ moments for the boundaries past the couple.
                    Cross_Section_Load(jitr, 2) = MomentLoadCrossSection(jtr, 1)
                    Cross_Section_Load(jitr, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        If jitr = dx Then
            jtr = jitr
        Else
            jtr = jitr + 1
        End If

        'FOR Force and Moment
        Cross_Section_Load(jtr, 1) = SupportDistance_FromFirstElement(1)
        ' Support 1 carries −M for the XZ plane.
        Cross_Section_Load(jtr, 2) = momentSupportXZ
        Cross_Section_Load(jtr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    'swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        '''''''''''''''''''''''''''''''''''''''''
        ''Moment calculation ends here
        '''''''''''''''''''''''''''''''''''''''''

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        dx = 1
        I_T = LeastMOI_BetweenSupports(1, 2)

        jitr = 1
        jtr = 1
        ''for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            MomentForceTable(itr, jitr) = (Cross_Section_Load(dx, 2) * 1000 * (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))

            itr = itr + 1

            ' For load
            MomentForceTable(itr, jitr) = (Cross_Section_Load(dx + 1, 2) * 1000 * (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))
            dx = dx + 1
            elementIndex = elementIndex + 1

        Next itr

        MomentForceTable(itr, jitr) = (Cross_Section_Load(dx, 2) * 1000 * (SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1))) / (2 * (MomentOfInertia(elementIndex) / I_T))
        jitr = jitr + 1
        dx = 1

        ''for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            ''for supports
            MomentForceTable(itr, jitr) = ((L1 * 2) / 3) + L2
            itr = itr + 1

            'for load
            MomentForceTable(itr, jitr) = (L1 / 3) + L2
            dx = dx + 1

        Next itr

        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)


        MomentForceTable(itr, jitr) = ((L1 * 2) / 3)

        jitr = jitr + 1
        dx = 1

        ''for each linearly varying loads
        For itr = 1 To actionCrossSection_Rows - 1

            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            ' For supports
            MomentForceTable(itr, jitr) = (L1 / 3) + L2
            itr = itr + 1

            ' for load
            MomentForceTable(itr, jitr) = ((L1 * 2) / 3) + L2
            dx = dx + 1

        Next itr

        L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
        L1 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1)

        MomentForceTable(itr, jitr) = (L1 / 3) + L2

        totMFTCol4 = 0
        totMFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows

            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / bearingDistance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / bearingDistance

            totMFTCol4 = totMFTCol4 + MomentForceTable(itr, 4)
            totMFTCol5 = totMFTCol5 + MomentForceTable(itr, 5)

        Next

        ' Divided by E × I_T alone, since column 1 already holds the 1000 factor.
        totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
        totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

        rotationSupp1_XZ = rotationSupp1_XZ + totMFTCol4
        rotationSupp2_XZ = rotationSupp2_XZ + totMFTCol5


    End Sub

    ''' <summary>
    ''' Handles radial loads beyond support 2. loadDistance is the load's offset from support 1,
    ''' larger than the span, so support 2 carries more than the load and support 1 a negative
    ''' share. The span moment runs from zero at support 1 to R1 × span / 1000 at support 2.
    ''' Example: 1000 placed 600 from support 1 on a 500 span gives reactions 1200 and −200 and −100
    ''' at support 2.
    ''' </summary>
    Private Sub OverHangFinalMoment_RadialForce()
        Dim itr As Short
        Dim jtr As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim momentCount As Short
        Dim bearingDistance As Double
        Dim loadDistance As Double
        Dim shaftElementCount As Short
        Dim shaftAxis As Double
        Dim actionCount As Short
        Dim element_Count As Short
        Dim reaction_Atsupports(,) As Double


        element_Count = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount

        supportsCount = frm.Shaft.SupportCount

        ''bearing
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ReDim MomentLoadCrossSection(element_Count + loadCount, 1)

        ReDim reaction_Atsupports(supportsCount, 2)

        rotationSupp1_XY = 0
        rotationSupp2_XY = 0
        rotationSupp1_XZ = 0
        rotationSupp2_XZ = 0

        actionCount = 0

        For itr = 1 To loadCount
            actionCount = 0
            momentIndex = 0

            ' A load exactly on support 2 gives zero here and is skipped.
            If SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(itr) < 0 Then
                loadDistance = LoadDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)
                reaction_Atsupports(2, 1) = (frm.Shaft.Loads(itr).RadialForce_XYPlane * loadDistance) / bearingDistance
                reaction_Atsupports(2, 2) = (frm.Shaft.Loads(itr).RadialForce_XZPlane * loadDistance) / bearingDistance

                ''find force magnitude over bearing A (i.e common reaction force)
                reaction_Atsupports(1, 1) = frm.Shaft.Loads(itr).RadialForce_XYPlane - reaction_Atsupports(2, 1)
                reaction_Atsupports(1, 2) = frm.Shaft.Loads(itr).RadialForce_XZPlane - reaction_Atsupports(2, 2)

                ' Every boundary inside the span lies before the load, so only support 1's
                ' reaction contributes to the moment.
                For jtr = 1 To element_Count - 1
                    shaftAxis = ElementDistance_FromFirstElement(jtr)
                    If shaftAxis > SupportDistance_FromFirstElement(1) And shaftAxis < SupportDistance_FromFirstElement(2) Then
                        MomentLoadCrossSection(momentIndex, 0) = (reaction_Atsupports(1, 1) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000
                        MomentLoadCrossSection(momentIndex, 1) = (reaction_Atsupports(1, 2) * (ElementDistance_FromFirstElement(jtr) - SupportDistance_FromFirstElement(1))) / 1000

                        actionCount = actionCount + 1
                        momentIndex = momentIndex + 1
                    End If
                Next jtr

                ''moment over bearings
                momentSupportXY = (reaction_Atsupports(1, 1) * bearingDistance) / 1000
                momentSupportXZ = (reaction_Atsupports(1, 2) * bearingDistance) / 1000

                Call calculateOverHangFinalRotation_RadialForceXY(loadDistance, itr, actionCount)
                Call calculateOverHangFinalRotation_RadialForceXZ(loadDistance, itr, actionCount)

            End If
        Next

        ' Added onto the supports once, after all loads beyond support 2.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + rotationSupp1_XY
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + rotationSupp1_XZ

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + rotationSupp2_XY
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + rotationSupp2_XZ

    End Sub


    ''' <summary>
    ''' Table for one load beyond support 2 in the XY plane. The points are the span boundaries plus
    ''' support 2 carrying momentSupportXY. The first stretch, from support 1, gives one triangle
    ''' and every later stretch two, ending at support 2, for 1 + 2 × momentIndex rows.
    ''' </summary>
    Private Sub calculateOverHangFinalRotation_RadialForceXY(loadDistance As Double, loadIndex As Short, distCnt As Short)
        Dim itr As Short
        Dim jtr As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim shaft_length As Double
        Dim shaftAxis As Double
        Dim shaftAxis2 As Double
        Dim shaftElementCnt As Short
        Dim reaction As Double
        Dim atr As Short

        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim I_T As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim dx As Double
        Dim jitr As Short
        Dim temp As Double
        Dim tempDist As Double
        Dim actionCrossSection(,) As Double

        loadCount = frm.Shaft.LoadCount
        supportsCount = frm.Shaft.SupportCount
        shaftElementCnt = frm.Shaft.Count

        shaft_length = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim actionCrossSection(dx, 3)
        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt - 1

            ' Boundaries before the load and inside the span.
            If _
            LoadDistance_FromFirstElement(loadIndex) - ElementDistance_FromFirstElement(itr) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
             (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then

                    actionCrossSection(jtr + 1, 1) = ElementDistance_FromFirstElement(itr)
                    actionCrossSection(jtr + 1, 2) = MomentLoadCrossSection(jtr, 0)
                    actionCrossSection(jtr + 1, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        ''For force and moment
        atr = jtr + 1
        ' Support 2 has the largest position, so it ends up last after sorting.
        actionCrossSection(atr, 1) = SupportDistance_FromFirstElement(2)
        actionCrossSection(atr, 2) = momentSupportXY
        actionCrossSection(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        Dim btr As Short

        itr = 1
        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        jtr = 1
        jitr = 1
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        ' First stretch from support 1, where the moment is zero: one triangle.
        RadialForceTable(itr, jtr) = (actionCrossSection(dx, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

        ' After the first stretch, elementIndex moves on every stretch.
        elementIndex = elementIndex + 1

        ' The loop runs up to actionCrossSection_Rows because the diagram ends at a nonzero moment
        ' on support 2 and needs no closing single triangle.
        For itr = 2 To actionCrossSection_Rows
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = (actionCrossSection(dx, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            itr = itr + 1

            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = (actionCrossSection(dx + 1, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            dx = dx + 1
            elementIndex = elementIndex + 1
        Next

        jtr = jtr + 1
        dx = 1
        itr = 1

        ''for each linearly varying loads
        l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        ' The first triangle's centroid lies a third of the stretch before the first point, l2 +
        ' l1/3 from support 2.
        RadialForceTable(itr, jtr) = (l1 / 3) + l2

        For itr = 2 To actionCrossSection_Rows
            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 1, 1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            dx = dx + 1
        Next

        jtr = jtr + 1
        dx = 1
        itr = 1

        'for each linearly varying loads
        l2 = 0
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        ' Column 3 starts with two thirds of the first stretch from support 1.
        RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

        For itr = 2 To actionCrossSection_Rows

            l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            dx = dx + 1
        Next

        jtr = jtr + 1

        totRFTCol4 = 0
        totRFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            RadialForceTable(itr, 4) = (RadialForceTable(itr, 1) * RadialForceTable(itr, 2)) / shaft_length
            RadialForceTable(itr, 5) = -(RadialForceTable(itr, 1) * RadialForceTable(itr, 3)) / shaft_length

            totRFTCol4 = totRFTCol4 + RadialForceTable(itr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(itr, 5)
        Next

        ' Same scaling and sign handling as the other radial tables.
        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))

        rotationSupp1_XY = rotationSupp1_XY + totRFTCol4
        rotationSupp2_XY = rotationSupp2_XY + totRFTCol5

    End Sub

    ''' <summary>
    ''' Mirror of the XY routine that uses column 1 of MomentLoadCrossSection and momentSupportXZ,
    ''' and adds to the XZ sums.
    ''' </summary>
    Private Sub calculateOverHangFinalRotation_RadialForceXZ(loadDistance As Double, loadIndex As Short, distCnt As Short)
        Dim itr As Short
        Dim jtr As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim shaft_length As Double
        Dim shaftAxis As Double
        Dim shaftAxis2 As Double
        Dim shaftElementCnt As Short
        Dim reaction As Double
        Dim atr As Short

        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim I_T As Double
        Dim l1 As Double
        Dim l2 As Double
        Dim dx As Double
        Dim jitr As Short
        Dim temp As Double
        Dim tempDist As Double
        Dim actionCrossSection(,) As Double


        loadCount = frm.Shaft.LoadCount
        supportsCount = frm.Shaft.SupportCount
        shaftElementCnt = frm.Shaft.Count

        shaft_length = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim actionCrossSection(dx, 3)
        ReDim RadialForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0
            actionCrossSection(itr, 2) = 0
            actionCrossSection(itr, 3) = 0
        Next

        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt - 1

            If _
            LoadDistance_FromFirstElement(loadIndex) - ElementDistance_FromFirstElement(itr) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
             (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then

                    actionCrossSection(jtr + 1, 1) = ElementDistance_FromFirstElement(itr)
                    ' XZ moments of the boundaries before the load.
                    actionCrossSection(jtr + 1, 2) = MomentLoadCrossSection(jtr, 1)
                    actionCrossSection(jtr + 1, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr


        ''For force and moment
        atr = jtr + 1
        actionCrossSection(atr, 1) = SupportDistance_FromFirstElement(2)
        ' Support 2 carries the XZ moment from the overhang load.
        actionCrossSection(atr, 2) = momentSupportXZ
        actionCrossSection(atr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    ''swap position
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr


        Dim btr As Short

        itr = 1
        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        jtr = 1
        jitr = 1
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        RadialForceTable(itr, jtr) = (actionCrossSection(dx, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

        elementIndex = elementIndex + 1

        For itr = 2 To actionCrossSection_Rows
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = (actionCrossSection(dx, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            itr = itr + 1

            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = (actionCrossSection(dx + 1, 2) * l1 * 0.5) / (MomentOfInertia(elementIndex) / I_T)

            dx = dx + 1
            elementIndex = elementIndex + 1
        Next

        jtr = jtr + 1
        dx = 1
        itr = 1

        ''for each linearly varying loads
        l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx, 1)
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
        RadialForceTable(itr, jtr) = (l1 / 3) + l2

        For itr = 2 To actionCrossSection_Rows
            l2 = SupportDistance_FromFirstElement(2) - actionCrossSection(dx + 1, 1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            dx = dx + 1
        Next

        jtr = jtr + 1
        dx = 1
        itr = 1

        'for each linearly varying loads
        l2 = 0
        l1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)

        RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

        For itr = 2 To actionCrossSection_Rows

            l2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(1)
            l1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
            RadialForceTable(itr, jtr) = (l1 / 3) + l2

            itr = itr + 1

            RadialForceTable(itr, jtr) = ((l1 * 2) / 3) + l2

            dx = dx + 1
        Next

        jtr = jtr + 1

        totRFTCol4 = 0
        totRFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            RadialForceTable(itr, 4) = (RadialForceTable(itr, 1) * RadialForceTable(itr, 2)) / shaft_length
            RadialForceTable(itr, 5) = -(RadialForceTable(itr, 1) * RadialForceTable(itr, 3)) / shaft_length

            totRFTCol4 = totRFTCol4 + RadialForceTable(itr, 4)
            totRFTCol5 = totRFTCol5 + RadialForceTable(itr, 5)
        Next

        ' Same scaling as the XY routine.
        totRFTCol4 = -((totRFTCol4 * 1000) / (ModOfElas * I_T))
        totRFTCol5 = -((totRFTCol5 * 1000) / (ModOfElas * I_T))

        rotationSupp1_XZ = rotationSupp1_XZ + totRFTCol4
        rotationSupp2_XZ = rotationSupp2_XZ + totRFTCol5

    End Sub

    ''' <summary>
    ''' Handles couples beyond support 2. The reactions ±M × 1000 / span give a span moment rising
    ''' linearly from zero at support 1 to M at support 2. Example: M = 50 on a 500 span gives 20 at
    ''' 200 and 50 at support 2.
    ''' </summary>
    Private Sub OverHangFinalMoment_BendingMoment()
        Dim itr As Short
        Dim jtr As Short
        Dim loadCount As Short
        Dim supportsCount As Short
        Dim momentCnt As Short
        Dim temporaryReaction(,) As Double
        Dim elementCount As Short
        Dim secondAxis As Double
        Dim shaftAxis As Double
        Dim supportNumber As Short
        Dim reaction As Double
        Dim bearingDistance As Double
        Dim loadDistance As Double
        Dim enactionCount As Short

        loadCount = frm.Shaft.LoadCount
        supportsCount = frm.Shaft.SupportCount
        elementCount = frm.Shaft.Count

        ''bearing
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        ReDim MomentLoadCrossSection(elementCount + loadCount, 1)

        ReDim temporaryReaction(supportsCount, 2)


        rotationSupp1_XY = 0
        rotationSupp2_XY = 0
        rotationSupp1_XZ = 0
        rotationSupp2_XZ = 0

        enactionCount = 0

        For itr = 1 To loadCount
            enactionCount = 0
            momentIndex = 0

            shaftAxis = LoadDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(1)
            secondAxis = SupportDistance_FromFirstElement(2) - LoadDistance_FromFirstElement(itr)

            ' Only couples past support 2 are taken; reaction holds the negative distance past it.
            If secondAxis < 0 Then
                If shaftAxis < 0 Then
                    reaction = shaftAxis
                ElseIf secondAxis < 0 Then
                    reaction = secondAxis
                End If

                temporaryReaction(2, 1) = -((frm.Shaft.Loads(itr).BendingMoment_XYPlane * 1000)) / bearingDistance
                temporaryReaction(2, 2) = -((frm.Shaft.Loads(itr).BendingMoment_XZPlane * 1000)) / bearingDistance

                temporaryReaction(1, 1) = -temporaryReaction(2, 1)
                temporaryReaction(1, 2) = -temporaryReaction(2, 2)

                ' This loop runs to the last element, whose end is tested against the span like
                ' the rest.
                For jtr = 1 To elementCount
                    loadDistance = ElementDistance_FromFirstElement(jtr)
                    If loadDistance > SupportDistance_FromFirstElement(1) And loadDistance < SupportDistance_FromFirstElement(2) Then
                        MomentLoadCrossSection(momentIndex, 0) = (temporaryReaction(1, 1) * (loadDistance - SupportDistance_FromFirstElement(1))) / 1000
                        MomentLoadCrossSection(momentIndex, 1) = (temporaryReaction(1, 2) * (loadDistance - SupportDistance_FromFirstElement(1))) / 1000

                        enactionCount = enactionCount + 1
                        momentIndex = momentIndex + 1
                    End If
                Next jtr

                ' Support 1's reaction times the span over 1000, which equals M.
                momentSupportXY = (temporaryReaction(1, 1) * bearingDistance) / 1000
                momentSupportXZ = (temporaryReaction(1, 2) * bearingDistance) / 1000


                Call calculateOverhangFinalRotation_BendingMomentXY(reaction, 1, itr, enactionCount)

                Call calculateOverhangFinalRotation_BendingMomentXZ(reaction, 1, itr, enactionCount)
            End If
        Next

        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + rotationSupp1_XY
        frm.Shaft.Supports(1).Rotation_XZPlane = frm.Shaft.Supports(1).Rotation_XZPlane + rotationSupp1_XZ

        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + rotationSupp2_XY
        frm.Shaft.Supports(2).Rotation_XZPlane = frm.Shaft.Supports(2).Rotation_XZPlane + rotationSupp2_XZ
    End Sub

    ''' <summary>
    ''' Table for one couple beyond support 2 in the XY plane, laid out like
    ''' calculateOverHangFinalRotation_RadialForceXY but with the 1000 factor in column 1. The
    ''' linear diagram ends at M on support 2.
    ''' </summary>
    Private Sub calculateOverhangFinalRotation_BendingMomentXY(ByVal loadDistance As Double, ByVal loadCnt As Short, ByVal loadNumber As Short, ByVal distCnt As Short)
        Dim itr As Short
        Dim jtr As Short

        Dim shaftElementCnt As Short
        Dim loadCount As Short
        Dim supportCount As Short
        Dim bearingDistance As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim Li As Double
        Dim dx As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim jitr As Short
        Dim atr As Short
        Dim Cross_Section_Load(,) As Double

        shaftElementCnt = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim Cross_Section_Load(dx, 3)
        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jitr = 0
        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt - 1
            ' Boundaries before the couple and inside the span.
            If LoadDistance_FromFirstElement(loadNumber) - ElementDistance_FromFirstElement(itr) > 0 Then
                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then
                    jitr = jitr + 1
                    Cross_Section_Load(jitr, 1) = ElementDistance_FromFirstElement(itr)
                    Cross_Section_Load(jitr, 2) = MomentLoadCrossSection(jtr, 0)
                    Cross_Section_Load(jitr, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        ' Support 2 goes right after the boundaries and stays last after sorting.
        jtr = jitr + 1

        ''For Force and Moment
        Cross_Section_Load(jtr, 1) = SupportDistance_FromFirstElement(2)
        Cross_Section_Load(jtr, 2) = momentSupportXY
        Cross_Section_Load(jtr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    ''swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        '''''''''''''''''''''''''''''''''''''''''
        ''Moment calculation ends here
        '''''''''''''''''''''''''''''''''''''''''

        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        jtr = 1
        itr = 1
        jitr = 1

        'for each linearly varying loads
        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))
        ' First triangle from support 1, where the moment is zero, up to the first point.
        MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx, 2) * 1000 * (L1)) / (MomentOfInertia(elementIndex) / I_T))

        elementIndex = elementIndex + 1

        ' Pairs of triangles per stretch up to support 2; elementIndex moves on every stretch.
        For itr = 2 To actionCrossSection_Rows
            Li = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx, 2) * 1000 * (Li)) / (MomentOfInertia(elementIndex) / I_T))

            itr = itr + 1
            Li = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            ' For load
            MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx + 1, 2) * 1000 * (Li)) / (MomentOfInertia(elementIndex) / I_T))

            dx = dx + 1

            elementIndex = elementIndex + 1

        Next


        jtr = jtr + 1
        dx = 1
        itr = 1

        ''for each linearly varying loads
        L2 = (SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1))

        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))

        ' Column 2 starts with the first triangle's centroid, a third of the stretch before the
        ' first point.
        MomentForceTable(itr, jtr) = L2 + (L1 / 3)

        For itr = 2 To actionCrossSection_Rows
            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)

            L1 = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            MomentForceTable(itr, jtr) = L2 + ((2 * L1) / 3)
            itr = itr + 1

            MomentForceTable(itr, jtr) = L2 + (L1 / 3)

            dx = dx + 1
        Next
        jtr = jtr + 1
        dx = 1
        itr = 1

        'for each linearly varying loads
        L2 = 0
        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))

        ' Column 3 starts with two thirds of the first stretch from support 1.
        MomentForceTable(itr, jtr) = L2 + ((L1 * 2) / 3)

        For itr = 2 To actionCrossSection_Rows
            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            MomentForceTable(itr, jtr) = (L1 / 3) + L2
            itr = itr + 1

            MomentForceTable(itr, jtr) = ((L1 * 2) / 3) + L2

            dx = dx + 1
        Next

        totMFTCol4 = 0
        totMFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / bearingDistance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / bearingDistance

            totMFTCol4 = totMFTCol4 + MomentForceTable(itr, 4)
            totMFTCol5 = totMFTCol5 + MomentForceTable(itr, 5)
        Next

        ' Divided by E × I_T alone, since column 1 already holds the 1000 factor.
        totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
        totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

        rotationSupp1_XY = rotationSupp1_XY + totMFTCol4
        rotationSupp2_XY = rotationSupp2_XY + totMFTCol5

    End Sub

    ''' <summary>
    ''' Mirror of the XY routine that uses column 1 of MomentLoadCrossSection and momentSupportXZ,
    ''' and adds to the XZ sums.
    ''' </summary>
    Private Sub calculateOverhangFinalRotation_BendingMomentXZ(ByVal loadDistance As Double, ByVal loadCnt As Short, ByVal loadNumber As Short, ByVal distCnt As Short)
        Dim itr As Short
        Dim jtr As Short

        Dim shaftElementCnt As Short
        Dim loadCount As Short
        Dim supportCount As Short
        Dim bearingDistance As Double
        Dim F_T As Double
        Dim I_T As Double
        Dim L1 As Double
        Dim L2 As Double
        Dim Li As Double
        Dim dx As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim temp As Double
        Dim jitr As Short
        Dim atr As Short
        Dim Cross_Section_Load(,) As Double

        shaftElementCnt = frm.Shaft.Count
        loadCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount
        bearingDistance = SupportDistance_FromFirstElement(2) - SupportDistance_FromFirstElement(1)

        actionCrossSection_Rows = 1 + (momentIndex * 2)
        actionCrossSection_Cols = 5

        dx = distCnt + 1
        ReDim Cross_Section_Load(dx, 3)
        ReDim MomentForceTable(actionCrossSection_Rows, actionCrossSection_Cols)

        For itr = 1 To dx
            Cross_Section_Load(itr, 1) = 0
            Cross_Section_Load(itr, 2) = 0
            Cross_Section_Load(itr, 3) = 0
        Next

        jitr = 0
        jtr = 0
        ''for sorting the element positions of moment
        For itr = 1 To shaftElementCnt - 1
            If LoadDistance_FromFirstElement(loadNumber) - ElementDistance_FromFirstElement(itr) > 0 Then

                If ((ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(1)) And _
                (ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(2))) Then
                    jitr = jitr + 1
                    Cross_Section_Load(jitr, 1) = ElementDistance_FromFirstElement(itr)
                    ' XZ moments for the boundaries before the couple.
                    Cross_Section_Load(jitr, 2) = MomentLoadCrossSection(jtr, 1)
                    Cross_Section_Load(jitr, 3) = 1
                    jtr = jtr + 1
                End If
            End If
        Next itr

        jtr = jitr + 1

        'For Force and Moment
        Cross_Section_Load(jtr, 1) = SupportDistance_FromFirstElement(2)
        Cross_Section_Load(jtr, 2) = momentSupportXZ
        Cross_Section_Load(jtr, 3) = 2

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If Cross_Section_Load(itr, 1) > Cross_Section_Load(jtr, 1) Then
                    ''swap position
                    temp = Cross_Section_Load(itr, 1)
                    Cross_Section_Load(itr, 1) = Cross_Section_Load(jtr, 1)
                    Cross_Section_Load(jtr, 1) = temp

                    temp = Cross_Section_Load(itr, 2)
                    Cross_Section_Load(itr, 2) = Cross_Section_Load(jtr, 2)
                    Cross_Section_Load(jtr, 2) = temp

                    temp = Cross_Section_Load(itr, 3)
                    Cross_Section_Load(itr, 3) = Cross_Section_Load(jtr, 3)
                    Cross_Section_Load(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        '''''''''''''''''''''''''''''''''''''''''
        ''Moment calculation ends here
        '''''''''''''''''''''''''''''''''''''''''

        dx = 1

        elementIndex = frm.Shaft.Supports(1).ElementNumber

        If frm.Shaft.Supports(1).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        I_T = LeastMOI_BetweenSupports(1, 2)

        jtr = 1
        itr = 1
        jitr = 1

        'for each linearly varying loads
        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))
        MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx, 2) * 1000 * (L1)) / (MomentOfInertia(elementIndex) / I_T))

        elementIndex = elementIndex + 1

        For itr = 2 To actionCrossSection_Rows
            Li = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx, 2) * 1000 * (Li)) / (MomentOfInertia(elementIndex) / I_T))

            itr = itr + 1
            Li = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            ''for load
            MomentForceTable(itr, jtr) = ((0.5 * Cross_Section_Load(dx + 1, 2) * 1000 * (Li)) / (MomentOfInertia(elementIndex) / I_T))

            dx = dx + 1

            elementIndex = elementIndex + 1
        Next


        jtr = jtr + 1
        dx = 1
        itr = 1

        ''for each linearly varying loads
        L2 = (SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx, 1))

        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))

        MomentForceTable(itr, jtr) = L2 + (L1 / 3)

        For itr = 2 To actionCrossSection_Rows
            L2 = SupportDistance_FromFirstElement(2) - Cross_Section_Load(dx + 1, 1)

            L1 = (Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1))

            MomentForceTable(itr, jtr) = L2 + ((2 * L1) / 3)
            itr = itr + 1

            MomentForceTable(itr, jtr) = L2 + (L1 / 3)

            dx = dx + 1
        Next

        jtr = jtr + 1
        dx = 1
        itr = 1

        'for each linearly varying loads
        L2 = 0
        L1 = (Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1))

        MomentForceTable(itr, jtr) = L2 + ((L1 * 2) / 3)

        For itr = 2 To actionCrossSection_Rows
            L2 = Cross_Section_Load(dx, 1) - SupportDistance_FromFirstElement(1)
            L1 = Cross_Section_Load(dx + 1, 1) - Cross_Section_Load(dx, 1)

            MomentForceTable(itr, jtr) = (L1 / 3) + L2
            itr = itr + 1

            MomentForceTable(itr, jtr) = ((L1 * 2) / 3) + L2
            dx = dx + 1
        Next

        totMFTCol4 = 0
        totMFTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            MomentForceTable(itr, 4) = (MomentForceTable(itr, 1) * MomentForceTable(itr, 2)) / bearingDistance
            MomentForceTable(itr, 5) = -(MomentForceTable(itr, 1) * MomentForceTable(itr, 3)) / bearingDistance

            totMFTCol4 = totMFTCol4 + MomentForceTable(itr, 4)
            totMFTCol5 = totMFTCol5 + MomentForceTable(itr, 5)
        Next

        ' Same scaling as the XY routine.
        totMFTCol4 = -((totMFTCol4) / (ModOfElas * I_T))
        totMFTCol5 = -((totMFTCol5) / (ModOfElas * I_T))

        rotationSupp1_XZ = rotationSupp1_XZ + totMFTCol4
        rotationSupp2_XZ = rotationSupp2_XZ + totMFTCol5

    End Sub

    ''This method calculates rotation due to UDL between the supports
    Private Sub calculateRotationDueToUDL(ByVal mSupportNumber As Short, ByVal nSupportNumber As Short)
        ' Rotations at the supports from the shaft's own weight between mSupportNumber and
        ' nSupportNumber. The routine recomputes the weights per unit length and finds the support
        ' reaction from the weight moment. It evaluates the moment at the interior boundaries and
        ' at every millimetre, then builds UDLTable with rectangle, triangle and curved-part rows
        ' sized from the largest per-millimetre moment in each stretch. The result goes into the
        ' XY rotations.
        Dim itr As Short
        Dim jtr As Short
        Dim lastRow As Short
        Dim firstRow As Short
        Dim xIndex As Double
        Dim supportDistance As Double
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim m_Distance As Short
        Dim bearingDistance As Double
        Dim actionCrossSection(,) As Double
        Dim dx As Short
        Dim reaction_Array() As Double
        Dim afterWeightMoment_Array() As Double
        Dim tempCount As Short
        Dim shaftElementTotalCount As Short
        Dim elementCount As Short
        Dim supportCount As Short
        Dim momentOfWeights As Double
        Dim startLength As Double
        Dim endLength As Double
        Dim totalWeight As Double
        Dim Reaction As Double
        Dim momentDueToWeightAtBearing As Double
        Dim cumulativeMoment As Double
        Dim weight As Double
        Dim temp_Length As Double
        Dim addFactorCount As Short
        Dim smallLength As Double
        Dim btr As Short
        Dim rowIndex As Short
        Dim moiIndex As Short
        Dim MaxMoment As Double
        Dim difference As Double
        Dim unitWeightArray() As Double
        Dim AXIS_UNITWEIGHT As Double
        Dim diameter As Double
        Dim elementLength As Double
        Dim support_distance As Double
        Dim I_T As Double
        Dim m_Count As Short
        Dim totalShaftLength As Double


        'shaft's element count
        shaftElementTotalCount = frm.Shaft.Count
        elementCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount

        actionCrossSection_Rows = 4 + ((shaftElementTotalCount - 1) * 3)
        actionCrossSection_Cols = 5

        dx = shaftElementTotalCount

        ' UnitWeight is rebuilt with the same formula as calculateWeight.
        ReDim UnitWeight(shaftElementTotalCount)
        ReDim actionCrossSection(dx, 3)
        ReDim reaction_Array(shaftElementTotalCount)
        ReDim afterWeightMoment_Array(shaftElementTotalCount)

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0 'load points
            actionCrossSection(itr, 2) = 0 'corresponding moment due to load at the point
            actionCrossSection(itr, 3) = 0
        Next

        ReDim unitWeightArray(shaftElementTotalCount)
        AXIS_UNITWEIGHT = 0

        For itr = 1 To shaftElementTotalCount
            ''Read the section diameter
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            elementLength = frm.Shaft.Item(itr).Length * 1000

            unitWeightArray(itr) = calculateSectionWeight(diameter, elementLength) / elementLength
            UnitWeight(itr) = calculateSectionWeight(diameter, elementLength) / elementLength

            AXIS_UNITWEIGHT = AXIS_UNITWEIGHT + (unitWeightArray(itr) * elementLength)
        Next itr

        m_Distance = mSupportNumber

        startLength = 0
        momentOfWeights = 0
        Reaction = 0
        momentDueToWeightAtBearing = 0
        totalWeight = 0
        ' Span between the two supports; it is recomputed before each later use because the
        ' variable is reused below.
        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        m_Count = 1

        ''moment of the weight between the supports about the first support
        For itr = 1 To shaftElementTotalCount

            If ElementDistance_FromFirstElement(itr) >= SupportDistance_FromFirstElement(mSupportNumber) And _
                 ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                reaction_Array(itr) = 0
                If m_Count = 1 Then
                    startLength = 0
                    endLength = ElementDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(m_Distance)
                    m_Count = m_Count + 1
                    m_Distance = m_Distance + 1

                Else

                    ' Later elements start where the previous element ended, unless both supports
                    ' share one element.
                    If shaftElementTotalCount = 1 Then
                        startLength = 0
                    ElseIf frm.Shaft.Supports(mSupportNumber).ElementNumber = frm.Shaft.Supports(nSupportNumber).ElementNumber Then
                        startLength = 0
                    Else
                        startLength = (ElementDistance_FromFirstElement(itr - 1) - SupportDistance_FromFirstElement(mSupportNumber))
                    End If

                    elementLength = frm.Shaft.Item(itr).Length * 1000
                    support_distance = frm.Shaft.Supports(m_Distance).SupportDistance * 1000

                    endLength = elementLength
                End If

                reaction_Array(itr) = unitWeightArray(itr) * endLength * (startLength + (endLength / 2))
                totalWeight = totalWeight + (endLength * UnitWeight(itr))
                momentOfWeights = momentOfWeights + reaction_Array(itr)
                startLength = startLength + endLength

            ElseIf ElementDistance_FromFirstElement(itr) >= SupportDistance_FromFirstElement(nSupportNumber) Then

                support_distance = frm.Shaft.Supports(m_Distance).SupportDistance * 1000

                ' When both supports are on one element, the part is the whole span.
                If frm.Shaft.Supports(mSupportNumber).ElementNumber = frm.Shaft.Supports(nSupportNumber).ElementNumber Then
                    endLength = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)
                ElseIf frm.Shaft.Supports(nSupportNumber).SupportDistance = 0 Then
                    endLength = frm.Shaft.Item(itr).Length * 1000
                Else
                    endLength = support_distance
                End If

                If shaftElementTotalCount = 1 Then
                    endLength = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)
                    startLength = 0
                ElseIf frm.Shaft.Supports(mSupportNumber).ElementNumber = frm.Shaft.Supports(nSupportNumber).ElementNumber Then
                    startLength = 0
                ElseIf itr = 1 Then
                    startLength = 0
                Else
                    startLength = (ElementDistance_FromFirstElement(itr - 1) - SupportDistance_FromFirstElement(mSupportNumber))
                End If

                reaction_Array(itr) = unitWeightArray(itr) * endLength * (startLength + (endLength / 2))
                totalWeight = totalWeight + (endLength * UnitWeight(itr))
                momentOfWeights = momentOfWeights + reaction_Array(itr)
                startLength = startLength + endLength
                Exit For
            End If

        Next itr

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        ' Dividing by the span gives support n's share, and Reaction is support m's. Example: a
        ' uniform 0.1 per mm over 500 gives weight 50, moment 12,500, support n 25 and Reaction
        ' 25.
        momentDueToWeightAtBearing = momentOfWeights / bearingDistance
        Reaction = totalWeight - momentDueToWeightAtBearing

        ''moment due to weight at every element position between the supports
        m_Distance = mSupportNumber

        startLength = 0
        smallLength = 0
        temp_Length = 0
        tempCount = 0

        ' Moment at each interior boundary x: Reaction × x, minus the weight of each span part
        ' before x times its lever arm, divided by 1000.
        For itr = 1 To shaftElementTotalCount - 1
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
             ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then

                weight = 0
                endLength = 0
                afterWeightMoment_Array(itr) = 0

                elementLength = frm.Shaft.Item(itr).Length * 1000
                temp_Length = ElementDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(mSupportNumber)

                ' On the element holding support m, only the part past the support counts.
                If frm.Shaft.Supports(m_Distance).ElementNumber = itr Then

                    support_distance = frm.Shaft.Supports(m_Distance).SupportDistance * 1000

                    If m_Distance = mSupportNumber Then
                        endLength = elementLength - support_distance
                    Else
                        endLength = support_distance
                    End If

                    If mSupportNumber = 1 And nSupportNumber = supportCount Then
                        m_Distance = mSupportNumber
                    Else
                        m_Distance = m_Distance + 1
                    End If
                Else
                    endLength = elementLength
                End If

                ' weight is w × part × part / 2: the current element's own part taken about its
                ' far end.
                weight = UnitWeight(itr) * endLength * (endLength / 2)

                cumulativeMoment = 0

                If itr <> 1 Then
                    startLength = startLength + endLength
                End If

                ' Adds the weight moment of every earlier element inside the span, each with its
                ' part length and its distance to boundary itr.
                For jtr = 1 To itr - 1
                    startLength = ElementDistance_FromFirstElement(itr) - ElementDistance_FromFirstElement(jtr)

                    If ElementDistance_FromFirstElement(jtr) > SupportDistance_FromFirstElement(mSupportNumber) And _
                     ElementDistance_FromFirstElement(jtr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                        addFactorCount = mSupportNumber

                        elementLength = frm.Shaft.Item(jtr).Length * 1000

                        If frm.Shaft.Supports(addFactorCount).ElementNumber = jtr Then

                            support_distance = frm.Shaft.Supports(addFactorCount).SupportDistance * 1000

                            If addFactorCount = mSupportNumber Then
                                smallLength = elementLength - support_distance
                            ElseIf addFactorCount = nSupportNumber Then
                                smallLength = support_distance
                            End If
                            addFactorCount = addFactorCount + 1

                        Else
                            smallLength = elementLength
                        End If

                        cumulativeMoment = cumulativeMoment + (UnitWeight(jtr) * smallLength * ((smallLength / 2) + startLength))
                    End If

                Next

                ' Example: uniform 0.1 on 500 with a boundary 200 into the span gives (25 × 200 −
                ' 0.1 × 200 × 100)/1000 = 3.
                afterWeightMoment_Array(itr) = ((Reaction * temp_Length) - cumulativeMoment - weight) / 1000

                tempCount = tempCount + 1

            End If

        Next itr

        ' The per-millimetre arrays are sized from the scaled shaft length and from the span plus
        ' one.
        totalShaftLength = calculateShaftLength() * 1000
        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber) + 1

        ReDim arrMomentDueToWeight(totalShaftLength)
        ReDim arrMomentDueToWeightUDL(bearingDistance)

        jtr = 0
        xIndex = 0

        ''moment due to weight at every millimetre between the supports
        For supportDistance = SupportDistance_FromFirstElement(mSupportNumber) To SupportDistance_FromFirstElement(nSupportNumber)
            bearingDistance = supportDistance - SupportDistance_FromFirstElement(mSupportNumber)
            arrMomentDueToWeightUDL(xIndex) = getMomentDueToWeight_InBetweenUDL(bearingDistance, Reaction, mSupportNumber, nSupportNumber)
            xIndex = xIndex + 1
        Next

        ' With no interior boundary the span gets one midspan point, using w × L² / 8 and Reaction
        ' × L / 2 with the weight of support m's element. Example: w = 0.1, L = 500 and Reaction
        ' 25 give (0.5 × 25 × 500 − 3,125)/1000 = 3.125.
        If tempCount = 0 Then
            reaction_Array(frm.Shaft.Supports(mSupportNumber).ElementNumber) = UnitWeight(frm.Shaft.Supports(mSupportNumber).ElementNumber) * 0.125 * (bearingDistance ^ 2)
            afterWeightMoment_Array(frm.Shaft.Supports(mSupportNumber).ElementNumber) = ((0.5 * Reaction * bearingDistance) - reaction_Array(frm.Shaft.Supports(mSupportNumber).ElementNumber)) / 1000
            tempCount = tempCount + 1
        End If

        ' Resized to one row per diagram point.
        ReDim actionCrossSection(tempCount, 3)

        jtr = 1
        For itr = 1 To shaftElementTotalCount
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
                 ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                actionCrossSection(jtr, 2) = afterWeightMoment_Array(itr)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next

        ' The single midspan point is marked type 3.
        If jtr = 1 Then
            actionCrossSection(jtr, 1) = (bearingDistance / 2) + SupportDistance_FromFirstElement(mSupportNumber)
            actionCrossSection(jtr, 2) = afterWeightMoment_Array(frm.Shaft.Supports(mSupportNumber).ElementNumber)
            actionCrossSection(jtr, 3) = 3
        End If

        ''count the rows of the table
        actionCrossSection_Rows = 4
        btr = 0
        jtr = 1
        For itr = 1 To tempCount
            If jtr <> tempCount Then
                If FormatNumber(actionCrossSection(jtr, 2), 4) = FormatNumber(actionCrossSection(jtr + 1, 2), 4) Then
                    btr = 2
                Else
                    btr = 3
                End If
                actionCrossSection_Rows = actionCrossSection_Rows + btr
                jtr = jtr + 1
            End If
        Next

        ReDim UDLTable(actionCrossSection_Rows, actionCrossSection_Cols)

        firstRow = 1
        itr = 1
        lastRow = actionCrossSection_Rows - 1
        dx = 1
        rowIndex = 1
        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        ' Least inertia between the given supports, used to scale every area.
        I_T = LeastMOI_BetweenSupports(mSupportNumber, nSupportNumber)

        ''areas of the moment diagram
        For itr = 1 To actionCrossSection_Rows
            ' On the stretches from support m to the first point and from the last point to
            ' support n there is a triangle under the point's moment plus a curved-part row. That
            ' row is the point moment / 6 when no per-millimetre moment in the stretch exceeds it,
            ' otherwise MaxMoment / 6.
            If itr = firstRow Or itr = lastRow Then
                If itr = firstRow Then
                    moiIndex = frm.Shaft.Supports(mSupportNumber).ElementNumber

                    If frm.Shaft.Supports(mSupportNumber).SupportDistance = frm.Shaft.Item(moiIndex).Length Then
                        moiIndex = moiIndex + 1
                    End If

                    rowIndex = 1
                    endLength = actionCrossSection(rowIndex, 1) - SupportDistance_FromFirstElement(mSupportNumber)
                ElseIf itr = lastRow Then
                    ' On the last stretch the section is support n's element, or the one before
                    ' when support n sits at its element's start.
                    If frm.Shaft.Supports(nSupportNumber).SupportDistance = 0 Then
                        moiIndex = frm.Shaft.Supports(nSupportNumber).ElementNumber - 1
                    Else
                        moiIndex = frm.Shaft.Supports(nSupportNumber).ElementNumber
                    End If

                    rowIndex = tempCount
                    endLength = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(rowIndex, 1)
                End If

                UDLTable(itr, 1) = (actionCrossSection(rowIndex, 2) * endLength) / (2 * (MomentOfInertia(moiIndex) / I_T))

                If itr = firstRow Then
                    MaxMoment = findMaximumMomentDueToWeight(SupportDistance_FromFirstElement(mSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber), _
                        actionCrossSection(rowIndex, 1) - SupportDistance_FromFirstElement(mSupportNumber), mSupportNumber, nSupportNumber)
                Else
                    MaxMoment = findMaximumMomentDueToWeight(actionCrossSection(rowIndex, 1) - SupportDistance_FromFirstElement(mSupportNumber), _
                        SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber), mSupportNumber, nSupportNumber)
                End If

                If Math.Round(MaxMoment, 4) <= Math.Round(actionCrossSection(rowIndex, 2), 4) Then
                    UDLTable(itr + 1, 1) = (actionCrossSection(rowIndex, 2) * endLength) / (6 * (MomentOfInertia(moiIndex) / I_T))
                Else
                    UDLTable(itr + 1, 1) = (2 * MaxMoment * endLength) / (12 * (MomentOfInertia(moiIndex) / I_T))
                End If

                itr = itr + 1
            Else
                ' Between two points, equal moments give a rectangle plus a curved part of
                ' (MaxMoment − end moment) × length / 12. Unequal moments give a rectangle under
                ' the smaller moment, a triangle of the difference and a curved part measured over
                ' the smaller moment.
                endLength = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

                If FormatNumber(actionCrossSection(dx, 2), 4) = FormatNumber(actionCrossSection(dx + 1, 2), 4) Then

                    UDLTable(itr, 1) = (actionCrossSection(dx, 2) * endLength) / (MomentOfInertia(moiIndex) / I_T)

                    MaxMoment = findMaximumMomentDueToWeight(actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber), _
                        actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(mSupportNumber), mSupportNumber, nSupportNumber)

                    MaxMoment = MaxMoment - actionCrossSection(dx + 1, 2)
                    UDLTable(itr + 1, 1) = (MaxMoment * endLength) / (12 * (MomentOfInertia(moiIndex) / I_T))

                    itr = itr + 1
                ElseIf actionCrossSection(dx, 2) <> actionCrossSection(dx + 1, 2) Then

                    If actionCrossSection(dx, 2) < actionCrossSection(dx + 1, 2) Then
                        difference = actionCrossSection(dx + 1, 2) - actionCrossSection(dx, 2)
                        UDLTable(itr, 1) = (actionCrossSection(dx, 2) * endLength) / (MomentOfInertia(moiIndex) / I_T)
                        UDLTable(itr + 2, 1) = (difference * endLength) / (2 * (MomentOfInertia(moiIndex) / I_T))
                    Else
                        difference = actionCrossSection(dx, 2) - actionCrossSection(dx + 1, 2)
                        UDLTable(itr, 1) = (actionCrossSection(dx + 1, 2) * endLength) / (MomentOfInertia(moiIndex) / I_T)
                        UDLTable(itr + 2, 1) = (difference * endLength) / (2 * (MomentOfInertia(moiIndex) / I_T))
                    End If

                    MaxMoment = findMaximumMomentDueToWeight(actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber), _
                        actionCrossSection(dx + 1, 1) - SupportDistance_FromFirstElement(mSupportNumber), mSupportNumber, nSupportNumber)

                    If actionCrossSection(dx, 2) < actionCrossSection(dx + 1, 2) Then
                        MaxMoment = MaxMoment - actionCrossSection(dx, 2)
                    Else
                        MaxMoment = MaxMoment - actionCrossSection(dx + 1, 2)
                    End If

                    UDLTable(itr + 1, 1) = (MaxMoment * endLength) / (12 * (MomentOfInertia(moiIndex) / I_T))
                    itr = itr + 2

                End If
            End If

            ' moiIndex moves on after each stretch. dx stays on the first point after the opening
            ' stretch, so the next stretch starts there.
            If itr <> 1 Then
                moiIndex = moiIndex + 1

                If itr <> 2 Then
                    dx = dx + 1
                End If
            End If
        Next

        itr = 1
        lastRow = actionCrossSection_Rows - 1
        firstRow = 1
        dx = 1
        rowIndex = 1
        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        ''distances of the centroids of the areas from the supports
        For itr = 1 To actionCrossSection_Rows
            If itr = firstRow Or itr = lastRow Then
                If itr = firstRow Then
                    endLength = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1)
                    smallLength = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

                    UDLTable(itr, 2) = endLength + (smallLength / 3)
                    UDLTable(itr + 1, 2) = endLength + (smallLength / 2)

                    UDLTable(itr, 3) = (2 * smallLength) / 3
                    UDLTable(itr + 1, 3) = smallLength / 2
                ElseIf itr = lastRow Then
                    endLength = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1)

                    UDLTable(itr, 2) = (2 * endLength) / 3
                    UDLTable(itr + 1, 2) = endLength / 2

                    smallLength = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

                    UDLTable(itr, 3) = smallLength + (endLength / 3)
                    UDLTable(itr + 1, 3) = smallLength + (endLength / 2)
                End If
                'go next linear varying loads
                itr = itr + 1
            Else
                endLength = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                smallLength = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx + 1, 1)

                UDLTable(itr, 2) = endLength / 2 + smallLength
                UDLTable(itr + 1, 2) = endLength / 2 + smallLength

                ' Only stretches with differing end moments have a triangle row, at a third or two
                ' thirds depending on which end is higher.
                If FormatNumber(actionCrossSection(dx, 2), 4) <> FormatNumber(actionCrossSection(dx + 1, 2), 4) Then
                    If actionCrossSection(dx, 2) < actionCrossSection(dx + 1, 2) Then
                        UDLTable(itr + 2, 2) = endLength / 3 + smallLength
                    Else
                        UDLTable(itr + 2, 2) = (2 * endLength) / 3 + smallLength
                    End If
                End If

                endLength = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)
                smallLength = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

                UDLTable(itr, 3) = (endLength / 2) + smallLength
                UDLTable(itr + 1, 3) = endLength / 2 + smallLength

                If FormatNumber(actionCrossSection(dx, 2), 4) <> FormatNumber(actionCrossSection(dx + 1, 2), 4) Then

                    If actionCrossSection(dx, 2) < actionCrossSection(dx + 1, 2) Then
                        UDLTable(itr + 2, 3) = (2 * endLength) / 3 + smallLength
                    Else
                        UDLTable(itr + 2, 3) = endLength / 3 + smallLength
                    End If

                    itr = itr + 2
                Else
                    itr = itr + 1
                End If
            End If

            If itr <> 2 Then
                dx = dx + 1
            End If

        Next

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        totUDLTCol4 = 0
        totUDLTCol5 = 0

        ' Column 4 weights each area by its distance to support n and column 5 by its distance to
        ' support m, both over the span.
        For itr = 1 To actionCrossSection_Rows
            UDLTable(itr, 4) = (UDLTable(itr, 1) * UDLTable(itr, 2)) / bearingDistance
            UDLTable(itr, 5) = -(UDLTable(itr, 1) * UDLTable(itr, 3)) / bearingDistance

            totUDLTCol4 = totUDLTCol4 + UDLTable(itr, 4)
            totUDLTCol5 = totUDLTCol5 + UDLTable(itr, 5)
        Next

        ' The 1000 factor sits on the total here, as in the radial tables.
        totUDLTCol4 = -((totUDLTCol4 * 1000) / (ModOfElas * I_T))
        totUDLTCol5 = -((totUDLTCol5 * 1000) / (ModOfElas * I_T))


        ' Added to supports 1 and 2 whatever support numbers were passed in.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + totUDLTCol4
        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + totUDLTCol5


    End Sub

    ''This method calculates rotation due to the weight of the overhang before the first support
    Private Sub calculateOverHangInitial_RotationUDL(ByVal mSupportNumber As Short, ByVal nSupportNumber As Short)
        ' Rotations from the weight of the shaft before support mSupportNumber. That weight's
        ' moment about support m sets a linear diagram on the span, from −moment/1000 at support m
        ' to zero at support n. The diagram is tabulated as triangles and added to the XY
        ' rotations.
        Dim itr As Short
        Dim jtr As Short
        Dim jitr As Short
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim L2 As Double
        Dim L1 As Double
        Dim bearingDistance As Double
        Dim actionCrossSection(,) As Double
        Dim dx As Short
        Dim reaction_Array() As Double
        Dim afterWeightMoment_Array() As Double
        Dim tempCount As Short
        Dim shaftElementTotalCount As Short
        Dim elementCount As Short
        Dim supportCount As Short
        Dim momentOfWeights As Double
        Dim startLength As Double
        Dim endLength As Double
        Dim totalWeight As Double
        Dim Reaction As Double
        Dim momentDueToWeightAtBearing As Double
        Dim moiIndex As Short
        Dim temp_Length As Double
        Dim unitWeightArray() As Double
        Dim AXIS_UNITWEIGHT As Double
        Dim diameter As Double
        Dim elementLength As Double
        Dim I_T As Double
        Dim temp As Double


        'shaft's element count
        shaftElementTotalCount = frm.Shaft.Count
        elementCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount

        actionCrossSection_Rows = 4 + ((shaftElementTotalCount - 1) * 3)
        actionCrossSection_Cols = 5

        dx = shaftElementTotalCount

        ' UnitWeight is rebuilt with the same formula as calculateWeight.
        ReDim UnitWeight(shaftElementTotalCount)
        ReDim actionCrossSection(dx, 3)
        ReDim reaction_Array(shaftElementTotalCount)
        ReDim afterWeightMoment_Array(shaftElementTotalCount)


        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0 'load points
            actionCrossSection(itr, 2) = 0 'corresponding moment due to load at the point
            actionCrossSection(itr, 3) = 0
        Next

        ReDim unitWeightArray(shaftElementTotalCount)
        AXIS_UNITWEIGHT = 0

        For itr = 1 To shaftElementTotalCount
            'Read the section diameter
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            'In case of cone section, take average of the cone diameters
            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            elementLength = frm.Shaft.Item(itr).Length * 1000

            'Calculate section weight for element of unit length
            unitWeightArray(itr) = calculateSectionWeight(diameter, elementLength) / elementLength
            UnitWeight(itr) = calculateSectionWeight(diameter, elementLength) / elementLength

            AXIS_UNITWEIGHT = AXIS_UNITWEIGHT + (unitWeightArray(itr) * elementLength)
        Next itr

        startLength = 0
        momentOfWeights = 0
        Reaction = 0
        momentDueToWeightAtBearing = 0
        totalWeight = 0

        ''moment of the overhang weight about the first support
        For itr = 1 To shaftElementTotalCount
            If ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(mSupportNumber) Then
                reaction_Array(itr) = 0
                elementLength = frm.Shaft.Item(itr).Length * 1000
                endLength = elementLength
                If shaftElementTotalCount = 1 Then
                    startLength = 0
                Else
                    startLength = (SupportDistance_FromFirstElement(mSupportNumber) - ElementDistance_FromFirstElement(itr))
                End If

                reaction_Array(itr) = unitWeightArray(itr) * endLength * (startLength + (endLength / 2))

                totalWeight = totalWeight + (endLength * UnitWeight(itr))
                momentOfWeights = momentOfWeights + reaction_Array(itr)
            ElseIf ElementDistance_FromFirstElement(itr) >= SupportDistance_FromFirstElement(mSupportNumber) Then
                If shaftElementTotalCount = 1 Then
                    endLength = frm.Shaft.Supports(mSupportNumber).SupportDistance * 1000
                ElseIf (frm.Shaft.Supports(mSupportNumber).ElementNumber = itr + 1) And _
                       (frm.Shaft.Supports(mSupportNumber).SupportDistance = 0) Then
                    endLength = ElementDistance_FromFirstElement(itr)
                Else
                    endLength = frm.Shaft.Supports(mSupportNumber).SupportDistance * 1000
                End If
                startLength = 0

                reaction_Array(itr) = unitWeightArray(itr) * endLength * (startLength + (endLength / 2))

                totalWeight = totalWeight + (endLength * UnitWeight(itr))
                momentOfWeights = momentOfWeights + reaction_Array(itr)

                Exit For
            End If

        Next itr


        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        ' Reaction is the moment over the span, support n's reaction. Example: an overhang moment
        ' of 50,000 on a 500 span gives 100, so a boundary 200 into the span gets (100 × 200 −
        ' 50,000)/1000 = −30.
        momentDueToWeightAtBearing = -momentOfWeights / bearingDistance
        Reaction = -momentDueToWeightAtBearing

        startLength = 0
        temp_Length = 0
        tempCount = 0

        For itr = 1 To shaftElementTotalCount - 1
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
               ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then

                temp_Length = ElementDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(mSupportNumber)

                afterWeightMoment_Array(itr) = (Reaction * temp_Length - momentOfWeights) / 1000

                tempCount = tempCount + 1

            End If
        Next itr

        ' One more row for the support point added below.
        tempCount = tempCount + 1

        ReDim actionCrossSection(tempCount, 3)

        jtr = 1
        For itr = 1 To shaftElementTotalCount
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
               ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                actionCrossSection(jtr, 2) = afterWeightMoment_Array(itr)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ' Support m carries the overhang moment and sorts to the front.
        actionCrossSection(jtr, 1) = SupportDistance_FromFirstElement(mSupportNumber)
        actionCrossSection(jtr, 2) = -momentOfWeights / 1000
        actionCrossSection(jtr, 3) = 3

        dx = jtr

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        ' Two rows per stretch between points, plus one for the stretch to support n, where the
        ' moment is zero.
        actionCrossSection_Rows = 1 + ((tempCount - 1) * 2)

        ReDim UDLTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = 1

        moiIndex = frm.Shaft.Supports(mSupportNumber).ElementNumber

        If frm.Shaft.Supports(mSupportNumber).SupportDistance = frm.Shaft.Item(moiIndex).Length Then
            moiIndex = moiIndex + 1
        End If

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        I_T = LeastMOI_BetweenSupports(mSupportNumber, nSupportNumber)

        jitr = 1

        For itr = 1 To actionCrossSection_Rows - 1
            ' Column 1 carries the 1000 factor, so the total is divided by E × I_T alone.
            UDLTable(itr, jitr) = (actionCrossSection(dx, 2) * 1000 * (actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1))) / (2 * (MomentOfInertia(moiIndex) / I_T))

            itr = itr + 1

            UDLTable(itr, jitr) = (actionCrossSection(dx + 1, 2) * 1000 * (actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1))) / (2 * (MomentOfInertia(moiIndex) / I_T))

            dx = dx + 1
            moiIndex = moiIndex + 1
        Next itr

        UDLTable(itr, jitr) = (actionCrossSection(dx, 2) * 1000 * (SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1))) / (2 * (MomentOfInertia(moiIndex) / I_T))

        jitr = jitr + 1
        dx = 1

        For itr = 1 To actionCrossSection_Rows - 1

            L2 = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx + 1, 1)
            L1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            ' Column 2: distances from support n, with the start-peak triangle at two thirds of
            ' its stretch from the stretch's end.
            UDLTable(itr, jitr) = ((2 * L1) / 3) + L2
            itr = itr + 1

            UDLTable(itr, jitr) = (L1 / 3) + L2

            dx = dx + 1

        Next itr

        L1 = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1)

        UDLTable(itr, jitr) = (2 * L1 / 3)

        jitr = jitr + 1
        dx = 1

        For itr = 1 To actionCrossSection_Rows - 1

            ' Column 3: distances from support m.
            L2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)
            L1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            UDLTable(itr, jitr) = (L1 / 3) + L2

            itr = itr + 1

            UDLTable(itr, jitr) = (2 * L1 / 3) + L2

            dx = dx + 1

        Next itr

        L2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)
        L1 = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1)

        UDLTable(itr, jitr) = (L1 / 3) + L2

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        totUDLTCol4 = 0
        totUDLTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            UDLTable(itr, 4) = (UDLTable(itr, 1) * UDLTable(itr, 2)) / bearingDistance
            UDLTable(itr, 5) = -(UDLTable(itr, 1) * UDLTable(itr, 3)) / bearingDistance

            totUDLTCol4 = totUDLTCol4 + UDLTable(itr, 4)
            totUDLTCol5 = totUDLTCol5 + UDLTable(itr, 5)
        Next


        totUDLTCol4 = -((totUDLTCol4) / (ModOfElas * I_T))
        totUDLTCol5 = -((totUDLTCol5) / (ModOfElas * I_T))

        ' Added to supports 1 and 2 in the XY plane only.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + totUDLTCol4
        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + totUDLTCol5

    End Sub

    ''This method calculates rotation due to the weight of the overhang after the second support
    Private Sub calculateOverHangFinal_RotationUDL(ByVal mSupportNumber As Short, ByVal nSupportNumber As Short)
        ' Rotations from the weight beyond support nSupportNumber. Its moment about support n
        ' gives a span diagram running from zero at support m to −moment/1000 at support n, which
        ' is tabulated as triangles and added to the XY rotations.
        Dim itr As Short
        Dim jtr As Short
        Dim jitr As Short
        Dim actionCrossSection_Rows As Short
        Dim actionCrossSection_Cols As Short
        Dim L2 As Double
        Dim L1 As Double
        Dim m_Distance As Short
        Dim bearingDistance As Double
        Dim actionCrossSection(,) As Double
        Dim dx As Short
        Dim reaction_Array() As Double
        Dim afterWeightMoment_Array() As Double
        Dim tempCount As Short
        Dim shaftElementTotalCount As Short
        Dim elementCount As Short
        Dim supportCount As Short
        Dim momentOfWeights As Double
        Dim startLength As Double
        Dim endLength As Double
        Dim totalWeight As Double
        Dim Reaction As Double
        Dim momentDueToWeightAtBearing As Double
        Dim moiIndex As Short
        Dim temp_Length As Double
        Dim unitWeightArray() As Double
        Dim AXIS_UNITWEIGHT As Double
        Dim diameter As Double
        Dim elementLength As Double
        Dim support_distance As Double
        Dim I_T As Double
        Dim temp As Double


        'shaft's element count
        shaftElementTotalCount = frm.Shaft.Count
        elementCount = frm.Shaft.LoadCount
        supportCount = frm.Shaft.SupportCount

        actionCrossSection_Rows = 4 + ((shaftElementTotalCount - 1) * 3)
        actionCrossSection_Cols = 5

        dx = shaftElementTotalCount

        ReDim UnitWeight(shaftElementTotalCount)
        ReDim actionCrossSection(dx, 3)
        ReDim reaction_Array(shaftElementTotalCount)
        ReDim afterWeightMoment_Array(shaftElementTotalCount)

        For itr = 1 To dx
            actionCrossSection(itr, 1) = 0 'load points
            actionCrossSection(itr, 2) = 0 'corresponding moment due to load at the point
            actionCrossSection(itr, 3) = 0
        Next

        ReDim unitWeightArray(shaftElementTotalCount)
        AXIS_UNITWEIGHT = 0

        For itr = 1 To shaftElementTotalCount
            'Read the section diameter
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            'In case of cone section, take average of the cone diameters
            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            elementLength = frm.Shaft.Item(itr).Length * 1000

            unitWeightArray(itr) = calculateSectionWeight(diameter, elementLength) / elementLength
            UnitWeight(itr) = calculateSectionWeight(diameter, elementLength) / elementLength

            AXIS_UNITWEIGHT = AXIS_UNITWEIGHT + (unitWeightArray(itr) * elementLength)
        Next itr

        m_Distance = nSupportNumber
        startLength = 0
        momentOfWeights = 0
        Reaction = 0
        momentDueToWeightAtBearing = 0
        totalWeight = 0

        ''moment of the overhang weight about the second support
        For itr = 1 To shaftElementTotalCount
            ' Elements ending past support n. The one holding the support counts only the part
            ' after it, with an arm of half that part. Later elements count their full length,
            ' with the arm measured from the previous element's end.
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(nSupportNumber) Then
                reaction_Array(itr) = 0

                If frm.Shaft.Supports(m_Distance).ElementNumber = itr Then
                    elementLength = frm.Shaft.Item(itr).Length * 1000
                    support_distance = frm.Shaft.Supports(m_Distance).SupportDistance * 1000
                    endLength = elementLength - support_distance
                    ' m_Distance moves to the next support when one exists, so a further support's
                    ' element is handled the same way.
                    If m_Distance < supportCount Then m_Distance = m_Distance + 1
                    startLength = 0
                Else
                    elementLength = frm.Shaft.Item(itr).Length * 1000
                    endLength = elementLength
                    If shaftElementTotalCount = 1 Then
                        startLength = 0
                    Else
                        startLength = ElementDistance_FromFirstElement(itr - 1) - SupportDistance_FromFirstElement(nSupportNumber)
                    End If
                End If

                reaction_Array(itr) = unitWeightArray(itr) * endLength * (startLength + (endLength / 2))

                totalWeight = totalWeight + (endLength * UnitWeight(itr))
                momentOfWeights = momentOfWeights + reaction_Array(itr)
            End If

        Next itr

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        totalMomentDueToUDL = momentOfWeights
        momentDueToWeightAtBearing = momentOfWeights / bearingDistance
        ' Example: a moment of 50,000 on a 500 span gives Reaction −100, so a boundary 200 into
        ' the span gets −20 and support n −50.
        Reaction = -momentDueToWeightAtBearing

        m_Distance = mSupportNumber
        startLength = 0
        temp_Length = 0
        tempCount = 0

        For itr = 1 To shaftElementTotalCount - 1
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
               ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                temp_Length = ElementDistance_FromFirstElement(itr) - SupportDistance_FromFirstElement(mSupportNumber)
                afterWeightMoment_Array(itr) = (Reaction * temp_Length) / 1000

                tempCount = tempCount + 1
            End If
        Next itr

        tempCount = tempCount + 1

        ReDim actionCrossSection(tempCount, 3)

        jtr = 1
        For itr = 1 To shaftElementTotalCount
            If ElementDistance_FromFirstElement(itr) > SupportDistance_FromFirstElement(mSupportNumber) And _
               ElementDistance_FromFirstElement(itr) < SupportDistance_FromFirstElement(nSupportNumber) Then
                actionCrossSection(jtr, 1) = ElementDistance_FromFirstElement(itr)
                actionCrossSection(jtr, 2) = afterWeightMoment_Array(itr)
                actionCrossSection(jtr, 3) = 1
                jtr = jtr + 1
            End If
        Next itr

        ' Support n carries the overhang moment and sorts to the end.
        actionCrossSection(jtr, 1) = SupportDistance_FromFirstElement(nSupportNumber)
        actionCrossSection(jtr, 2) = -momentOfWeights / 1000
        actionCrossSection(jtr, 3) = 3

        dx = jtr

        ''then sort the element desending order in the distance
        For itr = 1 To dx
            For jtr = itr + 1 To dx
                If actionCrossSection(itr, 1) > actionCrossSection(jtr, 1) Then
                    temp = actionCrossSection(itr, 1)
                    actionCrossSection(itr, 1) = actionCrossSection(jtr, 1)
                    actionCrossSection(jtr, 1) = temp

                    temp = actionCrossSection(itr, 2)
                    actionCrossSection(itr, 2) = actionCrossSection(jtr, 2)
                    actionCrossSection(jtr, 2) = temp

                    temp = actionCrossSection(itr, 3)
                    actionCrossSection(itr, 3) = actionCrossSection(jtr, 3)
                    actionCrossSection(jtr, 3) = temp
                End If
            Next jtr
        Next itr

        ' One row for the first stretch from support m, where the moment is zero, and two for each
        ' later stretch up to support n.
        actionCrossSection_Rows = 1 + ((tempCount - 1) * 2)

        ReDim UDLTable(actionCrossSection_Rows, actionCrossSection_Cols)

        dx = 1

        moiIndex = frm.Shaft.Supports(mSupportNumber).ElementNumber

        If frm.Shaft.Supports(mSupportNumber).SupportDistance = frm.Shaft.Item(moiIndex).Length Then
            moiIndex = moiIndex + 1
        End If

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        I_T = LeastMOI_BetweenSupports(mSupportNumber, nSupportNumber)

        itr = 1
        jitr = 1

        endLength = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

        ' First stretch from support m: one triangle, with the 1000 factor in column 1.
        UDLTable(itr, jitr) = (0.5 * actionCrossSection(dx, 2) * 1000 * endLength) / (MomentOfInertia(moiIndex) / I_T)

        moiIndex = moiIndex + 1

        For itr = 2 To actionCrossSection_Rows
            endLength = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            UDLTable(itr, jitr) = (0.5 * actionCrossSection(dx, 2) * 1000 * endLength) / (MomentOfInertia(moiIndex) / I_T)

            itr = itr + 1
            endLength = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            UDLTable(itr, jitr) = (0.5 * actionCrossSection(dx + 1, 2) * 1000 * endLength) / (MomentOfInertia(moiIndex) / I_T)

            dx = dx + 1
            moiIndex = moiIndex + 1
        Next itr

        jitr = jitr + 1
        dx = 1
        itr = 1

        L2 = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx, 1)
        L1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

        ' Column 2 starts with the first triangle's centroid, a third of the stretch before the
        ' first point.
        UDLTable(itr, jitr) = (L1 / 3) + L2

        For itr = 2 To actionCrossSection_Rows
            L2 = SupportDistance_FromFirstElement(nSupportNumber) - actionCrossSection(dx + 1, 1)
            L1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            UDLTable(itr, jitr) = ((2 * L1) / 3) + L2
            itr = itr + 1

            UDLTable(itr, jitr) = (L1 / 3) + L2
            dx = dx + 1
        Next itr

        jitr = jitr + 1
        dx = 1
        itr = 1

        L2 = 0
        L1 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)

        ' Column 3 starts with two thirds of the first stretch from support m.
        UDLTable(itr, jitr) = ((2 * L1) / 3) + L2

        For itr = 2 To actionCrossSection_Rows
            L2 = actionCrossSection(dx, 1) - SupportDistance_FromFirstElement(mSupportNumber)
            L1 = actionCrossSection(dx + 1, 1) - actionCrossSection(dx, 1)

            UDLTable(itr, jitr) = (L1 / 3) + L2
            itr = itr + 1

            UDLTable(itr, jitr) = ((2 * L1) / 3) + L2
            dx = dx + 1
        Next itr

        bearingDistance = SupportDistance_FromFirstElement(nSupportNumber) - SupportDistance_FromFirstElement(mSupportNumber)

        totUDLTCol4 = 0
        totUDLTCol5 = 0

        For itr = 1 To actionCrossSection_Rows
            UDLTable(itr, 4) = (UDLTable(itr, 1) * UDLTable(itr, 2)) / bearingDistance
            UDLTable(itr, 5) = -(UDLTable(itr, 1) * UDLTable(itr, 3)) / bearingDistance
            totUDLTCol4 = totUDLTCol4 + UDLTable(itr, 4)
            totUDLTCol5 = totUDLTCol5 + UDLTable(itr, 5)
        Next itr

        ' Divided by E × I_T alone, since column 1 already holds the 1000 factor.
        totUDLTCol4 = -((totUDLTCol4) / (ModOfElas * I_T))
        totUDLTCol5 = -((totUDLTCol5) / (ModOfElas * I_T))

        ' Added to supports 1 and 2 in the XY plane only.
        frm.Shaft.Supports(1).Rotation_XYPlane = frm.Shaft.Supports(1).Rotation_XYPlane + totUDLTCol4
        frm.Shaft.Supports(2).Rotation_XYPlane = frm.Shaft.Supports(2).Rotation_XYPlane + totUDLTCol5

    End Sub


    ''This function returns the least moment of inertia between the two supports
    Private Function LeastMOI_BetweenSupports(ByVal mSupportNumber As Short, ByVal nSupportNumber As Short) As Double
        ' Returns the smallest MomentOfInertia among the elements from support m's element (or the
        ' next, when m sits at its end) up to support n's element (or the one before, when n sits
        ' at its start). Example: sections of 306,796 and 201,289 inside the span give 201,289.
        Dim itr As Short
        Dim jtr As Short
        Dim shaftElementCount As Short
        Dim elementIndex As Short
        Dim moi As Double

        shaftElementCount = frm.Shaft.Count
        elementIndex = frm.Shaft.Supports(mSupportNumber).ElementNumber

        If frm.Shaft.Supports(mSupportNumber).SupportDistance = frm.Shaft.Item(elementIndex).Length Then
            elementIndex = elementIndex + 1
        End If

        moi = MomentOfInertia(elementIndex)
        jtr = frm.Shaft.Supports(nSupportNumber).ElementNumber

        ' A support at offset 0 sits at its element's start, so that element lies outside the span
        ' unless the shaft has a single element.
        If frm.Shaft.Supports(nSupportNumber).SupportDistance = 0 Then
            If Not shaftElementCount = 1 Then
                jtr = jtr - 1
            End If
        End If

        ' The first element whose end falls outside the two support positions still takes part,
        ' and then the scan stops.
        For itr = elementIndex + 1 To jtr
            If (ElementDistance_FromFirstElement(itr) >= SupportDistance_FromFirstElement(mSupportNumber)) And _
               (ElementDistance_FromFirstElement(itr) <= SupportDistance_FromFirstElement(nSupportNumber)) Then
                If MomentOfInertia(itr) < moi Then
                    moi = MomentOfInertia(itr)
                End If
            Else
                If MomentOfInertia(itr) < moi Then
                    moi = MomentOfInertia(itr)
                End If
                Exit For
            End If
        Next itr

        LeastMOI_BetweenSupports = moi

    End Function

    ''This function calculates the moment due to unit weight
    ''and returns the magnitude for X moment
    Private Function calculateMomentDueToUnitWeight(ByVal X_Moment As Double) As Double
        ' Returns the moment at X_Moment from the shaft start due to the weight up to that point,
        ' measured from the free start. Whole elements before X add w × L × (L/2 + distance from
        ' their end to X). The element holding X adds w × (X − its start)² / 2. Example: elements
        ' of 100 and 200 with w 0.1 and 0.2 and X = 150 give 1000 + 250 = 1250.
        Dim itr As Short
        Dim momentDueWeight As Double
        Dim distance As Double
        Dim element_Length As Double
        Dim diameter As Double
        Dim shaftElementCount As Short

        shaftElementCount = frm.Shaft.Count

        ' UnitWeight is rebuilt with the same formula as calculateWeight, overwriting the module
        ' array.
        ReDim UnitWeight(shaftElementCount)

        ReDim UnitWeight(shaftElementCount)

        For itr = 1 To shaftElementCount
            'Read the section diameter
            diameter = frm.Shaft.Item(itr).Diameter * 1000

            'In case of cone section, take average of the cone diameters
            If frm.Shaft.Item(itr).SectionType = ShaftsSections.SectionTypes.shaftcone Then
                diameter = (frm.Shaft.Item(itr).Diameter * 1000 + frm.Shaft.Item(itr).SecondConeDiameter * 1000) / 2
            End If

            element_Length = frm.Shaft.Item(itr).Length * 1000

            UnitWeight(itr) = calculateSectionWeight(diameter, element_Length) / element_Length
        Next

        momentDueWeight = 0
        distance = 0

        For itr = 1 To shaftElementCount

            distance = distance + frm.Shaft.Item(itr).Length * 1000

            ' distance is the running end position, so the first element whose end reaches X holds
            ' the section, and the loop stops after its part-element term.
            If X_Moment <= distance Then
                If itr = 1 Then
                    momentDueWeight = momentDueWeight + (UnitWeight(itr) * ((X_Moment - 0) ^ 2)) / 2
                Else
                    momentDueWeight = momentDueWeight + (UnitWeight(itr) * ((X_Moment - ElementDistance_FromFirstElement(itr - 1)) ^ 2)) / 2
                End If
                Exit For
            Else
                momentDueWeight = momentDueWeight + (UnitWeight(itr) * (frm.Shaft.Item(itr).Length * 1000) * ((frm.Shaft.Item(itr).Length * 1000) / 2 + (X_Moment - ElementDistance_FromFirstElement(itr))))
            End If

        Next itr


        calculateMomentDueToUnitWeight = momentDueWeight

    End Function

End Module
End Namespace
