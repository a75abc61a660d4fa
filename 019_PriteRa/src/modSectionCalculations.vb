' Computes the cross-section properties of a column and passes them on to the column calculation.
' PerformCalculations calls SectionCalculations, which uses SectionType to pick one of nine shape
' routines. Each shape routine writes the area, both moments of inertia, both extreme-fibre
' distances and both section moduli into the module field out. PerformCalculations then takes the
' smaller moment of inertia and passes it, with the area, to ColumnCalculations, and returns out.
' Because out is a shared module field, values from one call stay there until the next shape
' routine overwrites them.
Imports System.Data.SQLite

Module modSectionCalculations
    ''' <summary>
    ''' Shared result structure that every shape routine writes into and PerformCalculations
    ''' returns. Results travel through this field, not through the shape routines' return values,
    ''' so each call overwrites the previous call's values.
    ''' </summary>
    Friend [out] As clsColumnsCal.Struct_ColumnsOutputs

    'Calculation for section properties
    Friend Function PerformCalculations(ByVal DesignCriteriaSeleted As Short, ByVal MaximumAxialForce As Double, ByVal CoefficientOfEndCondition As Double, ByVal SafetyFactor As Double, ByVal MaterialSelected As String, ByVal YieldStrength As Double, ByVal ModulusOfElasticity As Double, ByVal PoissonRatio As Double, ByVal SpecificMass As Double, ByVal SectionType As Integer, ByVal ColumnLength As Double, ByVal OutsideDiameter As Double, ByVal InsideDiameter As Double, ByVal Height As Double, ByVal Width As Double, ByVal SlotHeight As Double, ByVal SlotWidth As Double, ByVal TopWidth As Double, ByVal FlangeThickness As Double, ByVal WebThickness As Double, ByVal SectionArea As Double, ByVal MomentOfInertia_XX As Double, ByVal MomentOfInertia_YY As Double, ByVal CentreOfGravity_XX As Double, ByVal CentreOfGravity_YY As Double, ByVal BendingSectionModulus_XX As Double, ByVal BendingSectionModulus_YY As Double) As clsColumnsCal.Struct_ColumnsOutputs

        ' Any exception in this block is caught and ignored, and the function then returns the
        ' default structure value instead of out. Callers cannot tell a failed calculation from a
        ' result of all zeros.
        Try
            'Perform calculations based on section type
            SectionCalculations(SectionType, ColumnLength, OutsideDiameter, InsideDiameter, Height, Width, SlotHeight, SlotWidth, TopWidth, FlangeThickness, WebThickness)

            'Calculate leastmoment of inertia
            out.LeastMomentOfInertia = GetMinimumValue(out.MomentOfInertia_XX, out.MomentOfInertia_YY)

            ' Replaces the caller's SectionArea argument with the computed area. Because the
            ' parameter is ByVal, only this local copy changes.
            SectionArea = out.SectionArea

            'Perform calculations in Column module
            ColumnCalculations(DesignCriteriaSeleted, MaximumAxialForce, CoefficientOfEndCondition, SafetyFactor, MaterialSelected, YieldStrength, ModulusOfElasticity, PoissonRatio, SpecificMass, ColumnLength, SectionArea, out.LeastMomentOfInertia)

            ' Returns out as it stands after ColumnCalculations has returned.
            PerformCalculations = out

        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Sends the shared dimension set to the shape routine that uses it. Each routine reads only
    ''' its own subset of dimensions and ignores the rest, and its return value is discarded here.
    ''' </summary>
    Private Sub SectionCalculations(ByVal SectionType As Integer, ByVal ColumnLength As Double, ByVal OutsideDiameter As Double, ByVal InsideDiameter As Double, ByVal Height As Double, ByVal Width As Double, ByVal SlotHeight As Double, ByVal SlotWidth As Double, ByVal TopWidth As Double, ByVal FlangeThickness As Double, ByVal WebThickness As Double)
        Dim sType As Integer
        sType = SectionType

        Select Case sType
            Case 0
                'Set the circular member calculation outputs at column calculation structure
                CircularSectionCalculations(ColumnLength, OutsideDiameter, InsideDiameter)
            Case 1
                'Set the hexagonal member calculation outputs at column calculation structure
                HexagonalSectionCalculations(ColumnLength, Height)
            Case 2
                'Set the Square member calculation outputs at column calculation structure
                SquareSectionCalculations(ColumnLength, Width, SlotWidth)
            Case 3
                'Set the Rectangular member calculation outputs at column calculation structure
                RectangularSectionCalculations(ColumnLength, Width, Height, SlotWidth, SlotHeight)
            Case 4
                'Set the Triangular member calculation outputs at column calculation structure
                TriangularSectionCalculations(ColumnLength, Width, Height)
            Case 5
                'Set the Trapezoidal member calculation outputs at column calculation structure
                TrapezoidalSectionCalculations(ColumnLength, Width, TopWidth, Height)
            Case 6
                'Set the I member calculation outputs at column calculation structure
                I_SectionCalculations(ColumnLength, Width, TopWidth, Height, FlangeThickness, WebThickness)
            Case 7
                'Set the L member calculation outputs at column calculation structure
                L_SectionCalculations(ColumnLength, Width, Height, FlangeThickness, WebThickness)
            Case 8
                'Set the C member calculation outputs at column calculation structure
                C_SectionCalculations(ColumnLength, Width, Height, FlangeThickness, WebThickness)
            ' An unknown section type writes nothing, so out keeps whatever an earlier call left
            ' in it.
            Case Else
                Exit Select
        End Select
    End Sub

    'Calculations for Circular member
    Private Function CircularSectionCalculations(ByVal ColumnLength As Double, ByVal OuterDiameter As Double, ByVal InsideDiameter As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia As Double
        Dim sectionModulus, centerToOuterFeeback As Double
        Try
            ' Hollow tube with outer diameter D and inner diameter d; d = 0 gives a solid bar. For
            ' D = 4 and d = 2: area = pi*(16-4)/4 ≈ 9.42, I = pi*(256-16)/64 ≈ 11.78, and Z =
            ' 11.78/2 ≈ 5.89.
            crossSectionalArea = (Math.PI * (Math.Pow(OuterDiameter, 2) - Math.Pow(InsideDiameter, 2))) / 4
            momentOfInertia = (Math.PI * (Math.Pow(OuterDiameter, 4) - Math.Pow(InsideDiameter, 4))) / 64
            centerToOuterFeeback = OuterDiameter / 2
            sectionModulus = momentOfInertia / centerToOuterFeeback
            ' The section is symmetric about every diameter, so both axes get the same modulus,
            ' distance and inertia.
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulus
            out.CentreOfGravity_XX = centerToOuterFeeback
            out.CentreOfGravity_YY = centerToOuterFeeback
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertia
            out.SectionArea = crossSectionalArea
            CircularSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function


    'Calculations for Hexagonal member
    Private Function HexagonalSectionCalculations(ByVal ColumnLength As Double, ByVal Height As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia As Double
        Dim centerToOuterFeeback As Double, CentreOfGravity_YY As Double
        Dim sectionModulus_XX As Double, sectionModulus_YY As Double
        Dim radius As Double
        Try
            ' Height is taken as the across-flats size, so its half is the centre-to-flat
            ' distance. The radius comes from dividing that half by 0.866009.
            centerToOuterFeeback = Height / 2
            radius = centerToOuterFeeback / 0.866009
            CentreOfGravity_YY = radius
            ' Area is half of six radii times the centre-to-flat distance. For Height = 2: half =
            ' 1, radius ≈ 1.1547, and area ≈ 0.5*6.928*1 ≈ 3.464.
            crossSectionalArea = 0.5 * (radius * 6) * centerToOuterFeeback
            ' One inertia value serves both axes. For radius ≈ 1.1547, I ≈ 5*1.732*1.778/16 ≈
            ' 0.962.
            momentOfInertia = (5 * Math.Sqrt(3) * Math.Pow(radius, 4)) / 16
            ' The two axes get different moduli from fixed coefficients times radius cubed. For
            ' r^3 ≈ 1.540, Z_XX ≈ 0.962 and Z_YY ≈ 0.833.
            sectionModulus_XX = 0.625 * Math.Pow(radius, 3)
            sectionModulus_YY = 0.5413 * Math.Pow(radius, 3)
            'Set output values at column calculation structure
            out.BendingSectionModulus_XX = sectionModulus_XX
            out.BendingSectionModulus_YY = sectionModulus_YY
            ' The XX distance is the centre-to-flat half height, and the YY distance is the larger
            ' centre-to-corner radius.
            out.CentreOfGravity_XX = centerToOuterFeeback
            out.CentreOfGravity_YY = CentreOfGravity_YY
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertia
            out.SectionArea = crossSectionalArea
            HexagonalSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for Square member
    Private Function SquareSectionCalculations(ByVal ColumnLength As Double, ByVal Width As Double, ByVal SlotWidth As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia As Double
        Dim sectionModulus, centerToOuterFeeback, centralMember As Double
        Try
            ' Outer square of side Width with a centred square hole of side SlotWidth; SlotWidth =
            ' 0 gives a solid square. For 4 and 2: area = 16-4 = 12, I = (256-16)/12 = 20, and Z =
            ' 20/2 = 10 on both axes.
            crossSectionalArea = (Math.Pow(Width, 2)) - (Math.Pow(SlotWidth, 2))
            momentOfInertia = (Math.Pow(Width, 4) / 12) - (Math.Pow(SlotWidth, 4) / 12)
            centerToOuterFeeback = Width / 2
            sectionModulus = momentOfInertia / centerToOuterFeeback
            centralMember = (Width - SlotWidth) / 2
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulus
            out.CentreOfGravity_XX = centerToOuterFeeback
            out.CentreOfGravity_YY = centerToOuterFeeback
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertia
            out.SectionArea = crossSectionalArea
            SquareSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for Rectangular member
    Private Function RectangularSectionCalculations(ByVal ColumnLength As Double, ByVal Width As Double, ByVal Height As Double, ByVal SlotWidth As Double, ByVal SlotHeight As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia, momentOfInertiaYY As Double
        Dim sectionModulus, sectionModulusYY As Double, centerToOuterFeeback_XX As Double, centerToOuterFeeback_YY As Double
        Dim centralMember_YY As Double, centralMemeber_XX As Double, Value1, Value2, Value3, Value4 As Double
        Try
            ' Outer rectangle minus a centred rectangular slot, with Height measured along the XX
            ' bending direction. For a 4 x 6 section with a 2 x 4 slot: area = 24-8 = 16, Ixx =
            ' 72-10.67 ≈ 61.33, and Iyy = 32-2.67 ≈ 29.33.
            crossSectionalArea = ((Width * Height) - (SlotWidth * SlotHeight))
            momentOfInertia = (Width * (Math.Pow(Height, 3)) / 12) - (SlotWidth * (Math.Pow(SlotHeight, 3)) / 12)
            momentOfInertiaYY = (Math.Pow(Width, 3) * Height / 12) - (Math.Pow(SlotWidth, 3) * SlotHeight / 12)
            ' The extreme fibre lies at half the outer size on each axis. In the 4 x 6 example
            ' this gives Zxx ≈ 61.33/3 ≈ 20.44 and Zyy ≈ 29.33/2 ≈ 14.67.
            centerToOuterFeeback_XX = Height / 2
            centerToOuterFeeback_YY = Width / 2
            sectionModulus = momentOfInertia / centerToOuterFeeback_XX
            sectionModulusYY = momentOfInertiaYY / centerToOuterFeeback_YY
            centralMember_YY = (Width - SlotWidth) / 2
            centralMemeber_XX = (Height - SlotHeight) / 2
            Value1 = Math.Pow(Width - centralMemeber_XX, 2)
            Value2 = Math.Pow(SlotWidth - centralMember_YY, 2)
            Value3 = Math.Pow(centralMemeber_XX, 2)
            Value4 = Math.Pow(centralMember_YY, 2)
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = centerToOuterFeeback_XX
            out.CentreOfGravity_YY = centerToOuterFeeback_YY
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            RectangularSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for Triangular member
    Private Function TriangularSectionCalculations(ByVal ColumnLength As Double, ByVal Width As Double, ByVal Height As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia As Double
        Dim momentOfInertiaYY As Double, sectionModulus As Double
        Dim sectionModulusYY As Double, centerToOuterFeeback_XX As Double, centerToOuterFeeback_YY As Double
        Try
            ' Triangle with base Width and height Height; Ixx is about the horizontal centroidal
            ' axis. For W = 6 and H = 3: area = 9 and Ixx = 6*27/36 = 4.5.
            crossSectionalArea = (Width * Height) / 2
            momentOfInertia = Width * Math.Pow(Height, 3) / 36
            ' Iyy treats the section as two right triangles, each of base W/2, about the vertical
            ' centreline, which gives H*W^3/48. For W = 6 and H = 3 this is 13.5.
            momentOfInertiaYY = 2 * (Height * Math.Pow((Width / 2), 3)) / 12
            ' The centroid sits H/3 above the base, so the farthest fibre is the apex at 2H/3. For
            ' H = 3 that is 2, giving Zxx = 2.25, and with half the base at 3, Zyy = 4.5.
            centerToOuterFeeback_XX = 2 * Height / 3
            centerToOuterFeeback_YY = Width / 2
            sectionModulus = momentOfInertia / centerToOuterFeeback_XX
            sectionModulusYY = momentOfInertiaYY / centerToOuterFeeback_YY
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = centerToOuterFeeback_XX
            out.CentreOfGravity_YY = centerToOuterFeeback_YY
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            TriangularSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for Trapezoidal member
    Private Function TrapezoidalSectionCalculations(ByVal ColumnLength As Double, ByVal BaseWidth As Double, ByVal TopWidth As Double, ByVal Height As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim crossSectionalArea, momentOfInertia, momentOfInertiaYY As Double
        Dim sectionModulus, sectionModulusYY As Double
        Dim centerToOuterFeeback_XX, centerToOuterFeeback_YY As Double, AddOff As Double
        Try
            ' AddOff is how much wider the base is than the top; it is zero for a rectangle, and
            ' then the formulas below reduce to the rectangle results (Ixx = a*H^3/12, distance
            ' H/2).
            AddOff = BaseWidth - TopWidth
            crossSectionalArea = (Height * (BaseWidth + TopWidth)) / 2
            ' Centroidal Ixx written in terms of top width a and AddOff d. For a = 2, base 4 and H
            ' = 3, d = 2 and Ixx = 52/216*27 = 6.5.
            momentOfInertia = ((6 * (Math.Pow(TopWidth, 2)) + 6 * TopWidth * AddOff + (Math.Pow(AddOff, 2))) / (36 * (2 * TopWidth + AddOff))) * (Math.Pow(Height, 3))
            ' Iyy is about the vertical centreline. With the same numbers, 3*6*(16+4)/48 = 7.5,
            ' and with half the base at 2, Zyy = 3.75.
            momentOfInertiaYY = Height * (BaseWidth + TopWidth) * (Math.Pow(BaseWidth, 2) + Math.Pow(TopWidth, 2)) / 48
            ' Distance from the centroid to the TopWidth edge. For a = 2, d = 2 and H = 3: 10/18*3
            ' ≈ 1.667, so the centroid is 1.333 above the base and Zxx = 6.5/1.667 ≈ 3.9.
            centerToOuterFeeback_XX = ((3 * TopWidth + 2 * AddOff) / (3 * (2 * TopWidth + AddOff))) * Height
            centerToOuterFeeback_YY = BaseWidth / 2
            sectionModulus = momentOfInertia / centerToOuterFeeback_XX
            sectionModulusYY = momentOfInertiaYY / centerToOuterFeeback_YY
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = centerToOuterFeeback_XX
            out.CentreOfGravity_YY = centerToOuterFeeback_YY
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            TrapezoidalSectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for General I member
    Private Function I_SectionCalculations(ByVal ColumnLength As Double, ByVal BottomFlangeWidth As Double, ByVal TopFlangeWidth As Double, ByVal Height As Double, ByVal FlangeThickness As Double, ByVal WebThickness As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim A1, A2, A3 As Double
        Dim crossSectionalArea, momentOfInertia, momentOfInertiaYY As Double
        Dim sectionModulus, sectionModulusYY As Double
        Dim centerOfGravityFromBottom, centerOfGravityFromTop, yBar As Double
        Dim CentreOfGravity_YY, CentreOfGravity_XX As Double
        Dim Ix1, Ix2, Ix3 As Double
        Dim Iy1, Iy2, Iy3 As Double
        Try
            ' The section is split into bottom flange, top flange and a web that spans only the
            ' height between the flanges, so no area is counted twice.
            A1 = BottomFlangeWidth * FlangeThickness
            A2 = TopFlangeWidth * FlangeThickness
            A3 = (Height - 2 * FlangeThickness) * WebThickness
            'Area
            crossSectionalArea = A1 + A2 + A3
            'C-of-g
            centerOfGravityFromBottom = ((A1 * FlangeThickness / 2) + (A2 * (Height - FlangeThickness / 2)) + (A3 * (FlangeThickness + (Height - 2 * FlangeThickness) / 2))) / crossSectionalArea
            centerOfGravityFromTop = Height - centerOfGravityFromBottom
            ' Section moduli use the larger distance from the centroid to the top or bottom face,
            ' so that they describe the extreme fibre when the flanges differ.
            CentreOfGravity_XX = GetMaximumValue(centerOfGravityFromBottom, centerOfGravityFromTop)
            CentreOfGravity_YY = GetMaximumValue(BottomFlangeWidth, TopFlangeWidth) / 2
            'About X horizontal centroidal axis
            yBar = centerOfGravityFromBottom
            ' Each part adds its own inertia plus area times the squared offset from yBar. In the
            ' 10/1/12/1 example, each flange gives 0.833+302.5 and the web gives 83.33, so Ixx =
            ' 690 and Zxx = 115.
            Ix1 = ((BottomFlangeWidth * Math.Pow(FlangeThickness, 3)) / 12) + (BottomFlangeWidth * FlangeThickness * (Math.Pow((yBar - (FlangeThickness / 2)), 2)))
            Ix2 = TopFlangeWidth * Math.Pow(FlangeThickness, 3) / 12 + (TopFlangeWidth * FlangeThickness * (Math.Pow((yBar - (Height - (FlangeThickness / 2))), 2)))
            Ix3 = (Math.Pow(Height - (2 * FlangeThickness), 3) * WebThickness / 12) + ((Height - (2 * FlangeThickness)) * WebThickness * (Math.Pow((yBar - (FlangeThickness + ((Height - (2 * FlangeThickness)) / 2))), 2)))
            momentOfInertia = Ix1 + Ix2 + Ix3
            'About Y vertical divider line at middle of flanges
            Iy1 = FlangeThickness * Math.Pow(BottomFlangeWidth, 3) / 12
            Iy2 = FlangeThickness * Math.Pow(TopFlangeWidth, 3) / 12
            Iy3 = (Height - (2 * FlangeThickness)) * Math.Pow(WebThickness, 3) / 12
            momentOfInertiaYY = Iy1 + Iy2 + Iy3
            sectionModulus = momentOfInertia / CentreOfGravity_XX
            sectionModulusYY = momentOfInertiaYY / CentreOfGravity_YY
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = CentreOfGravity_XX
            out.CentreOfGravity_YY = CentreOfGravity_YY
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            I_SectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for L member
    Private Function L_SectionCalculations(ByVal ColumnLength As Double, ByVal FlangeWidth As Double, ByVal Height As Double, ByVal FlangeThickness As Double, ByVal WebThickness As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim ar1, ar2 As Double
        Dim crossSectionalArea, momentOfInertia, momentOfInertiaYY As Double
        Dim sectionModulus, sectionModulusYY As Double
        Dim y1, y2, x1, x2, cgX, cgY, centerOfGravityFromBottom, centerOfGravityFromRight As Double
        Dim Ix1, Ix2, Iy1, Iy2 As Double
        Try
            ' The leg along FlangeWidth excludes the corner square, and the leg along Height is
            ' taken at its full length, so the corner is counted once.
            ar1 = (FlangeWidth - WebThickness) * FlangeThickness
            ar2 = Height * WebThickness
            crossSectionalArea = ar1 + ar2
            ' y is measured from the outer face of the FlangeWidth leg, and x from the outer face
            ' of the Height leg. These positions are the part centroids used in the weighted
            ' averages below.
            y1 = FlangeThickness / 2
            y2 = Height / 2
            x1 = WebThickness + ((FlangeWidth - WebThickness) / 2)
            x2 = WebThickness / 2
            ' For FlangeWidth 6, Height 8 and both thicknesses 1: areas are 5 and 8, cgY =
            ' (2.5+32)/13 ≈ 2.654, and cgX = (17.5+4)/13 ≈ 1.654.
            cgY = ((ar1 * y1) + (ar2 * y2)) / crossSectionalArea
            cgX = ((ar1 * x1) + (ar2 * x2)) / crossSectionalArea
            ' Distances to the far ends of the two legs. In the example these are 8-2.654 ≈ 5.346
            ' and 6-1.654 ≈ 4.346, and they are used as the extreme-fibre distances.
            centerOfGravityFromBottom = Height - cgY
            centerOfGravityFromRight = FlangeWidth - cgX
            Ix1 = (FlangeWidth - WebThickness) * Math.Pow(FlangeThickness, 3) / 12
            ' The offsets are reused in place as distances from the centroid. Their sign does not
            ' matter, because they are only squared in the parallel-axis terms.
            y1 = cgY - y1
            Ix2 = Math.Pow(Height, 3) * WebThickness / 12
            y2 = Math.Abs(y2 - cgY)
            ' In the example, Ixx ≈ 0.417 + 5*2.154^2 + 42.67 + 8*1.346^2 ≈ 80.8, giving Zxx ≈
            ' 15.1.
            momentOfInertia = Ix1 + (ar1 * Math.Pow(y1, 2)) + (Ix2 + (ar2 * Math.Pow(y2, 2)))
            Iy1 = FlangeThickness * Math.Pow(FlangeWidth - WebThickness, 3) / 12
            x1 = cgX - x1
            Iy2 = Math.Pow(WebThickness, 3) * Height / 12
            x2 = Math.Abs(x2 - cgX)
            ' Same parallel-axis sum about the vertical axis, using the x offsets and dividing
            ' later by the distance to the tip of the FlangeWidth leg.
            momentOfInertiaYY = Iy1 + (ar1 * Math.Pow(x1, 2)) + (Iy2 + (ar2 * Math.Pow(x2, 2)))
            sectionModulus = momentOfInertia / centerOfGravityFromBottom
            sectionModulusYY = momentOfInertiaYY / centerOfGravityFromRight
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = centerOfGravityFromBottom
            out.CentreOfGravity_YY = centerOfGravityFromRight
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            L_SectionCalculations = out

        Catch ex As Exception
        End Try
    End Function

    'Calculations for Channel member
    Private Function C_SectionCalculations(ByVal ColumnLength As Double, ByVal FlangeWidth As Double, ByVal Height As Double, ByVal FlangeThickness As Double, ByVal WebThickness As Double) As clsColumnsCal.Struct_ColumnsOutputs
        Dim A1, A2 As Double
        Dim crossSectionalArea, momentOfInertia, momentOfInertiaYY As Double
        Dim sectionModulus, sectionModulusYY As Double
        Dim Y1, Y2, Y3, X1, X2, X3 As Double
        Dim CgX, CgY, centerOfGravityFromBottom, centerOfGravityFromRight As Double
        Dim Ix1, Ix2, Iy1, Iy2 As Double
        Try
            ' A1 is one flange without the part that overlaps the web. Two equal flanges plus a
            ' full-height web make up the area, which is why A1 is added twice.
            A1 = (FlangeWidth - WebThickness) * FlangeThickness
            A2 = Height * WebThickness
            crossSectionalArea = A1 + A2 + A1
            ' Y is measured from the bottom face, with flanges at the bottom (Y1) and the top
            ' (Y3). Both flanges share one X, so the section is symmetric top to bottom and CgY
            ' lands at Height/2.
            Y1 = FlangeThickness / 2
            Y2 = Height / 2
            Y3 = Height - (FlangeThickness / 2)
            X1 = WebThickness + ((FlangeWidth - WebThickness) / 2)
            X2 = WebThickness / 2
            X3 = X1
            ' For FlangeWidth 4, Height 10 and thicknesses 1: A1 = 3, A2 = 10, area = 16, CgY = 5,
            ' and CgX = (7.5+5+7.5)/16 = 1.25, so the distance from the flange tips is 2.75.
            CgY = ((A1 * Y1) + (A2 * Y2) + (A1 * Y3)) / crossSectionalArea
            CgX = ((A1 * X1) + (A2 * X2) + (A1 * X3)) / crossSectionalArea
            centerOfGravityFromBottom = CgY
            centerOfGravityFromRight = FlangeWidth - CgX
            Ix1 = (FlangeWidth - WebThickness) * Math.Pow(FlangeThickness, 3) / 12
            Y1 = centerOfGravityFromBottom - Y1
            Ix2 = Math.Pow(Height, 3) * WebThickness / 12
            Y2 = Math.Abs(Y2 - centerOfGravityFromBottom)
            ' The flange term is doubled, which holds because both flanges lie the same distance
            ' from CgY. In the example, 2*(0.25+60.75)+83.33 ≈ 205.33, so Zxx ≈ 41.07.
            momentOfInertia = 2 * (Ix1 + (A1 * Math.Pow(Y1, 2))) + (Ix2 + (A2 * Math.Pow(Y2, 2)))
            Iy1 = FlangeThickness * Math.Pow(FlangeWidth - WebThickness, 3) / 12
            X1 = CgX - X1
            Iy2 = Math.Pow(WebThickness, 3) * Height / 12
            X2 = Math.Abs(X2 - CgX)
            ' In the example, 2*(2.25+4.69)+(0.833+5.625) ≈ 20.33, so Zyy ≈ 20.33/2.75 ≈ 7.39.
            momentOfInertiaYY = 2 * (Iy1 + (A1 * Math.Pow(X1, 2))) + (Iy2 + (A2 * Math.Pow(X2, 2)))
            sectionModulus = momentOfInertia / centerOfGravityFromBottom
            sectionModulusYY = momentOfInertiaYY / centerOfGravityFromRight
            out.BendingSectionModulus_XX = sectionModulus
            out.BendingSectionModulus_YY = sectionModulusYY
            out.CentreOfGravity_XX = centerOfGravityFromBottom
            out.CentreOfGravity_YY = centerOfGravityFromRight
            out.MomentOfInertia_XX = momentOfInertia
            out.MomentOfInertia_YY = momentOfInertiaYY
            out.SectionArea = crossSectionalArea
            C_SectionCalculations = out
            Exit Function
        Catch ex As Exception
        End Try
    End Function

    'Get the Maximum value
    Public Function GetMaximumValue(ByVal value1 As Double, ByVal value2 As Double) As Double
        ' Ties return value2, which is the same number. If either value is NaN the comparison is
        ' False, so value2 is returned.
        If value1 > value2 Then
            GetMaximumValue = value1
        Else
            GetMaximumValue = value2
        End If
    End Function

    'Get the Minimum value
    Public Function GetMinimumValue(ByVal value1 As Double, ByVal value2 As Double) As Double
        ' Ties return value2. If either value is NaN the comparison is False, so value2 is
        ' returned, and that value reaches out.LeastMomentOfInertia unchanged.
        If value1 < value2 Then
            GetMinimumValue = value1
        Else
            GetMinimumValue = value2
        End If
    End Function

End Module
