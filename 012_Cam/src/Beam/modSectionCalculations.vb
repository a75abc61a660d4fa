Namespace Beam
Module modSectionCalculations

    Public Sub SectionCalculations(SectionType As Integer, SectionLength As Double,
                                   OutsideDiameter As Double, InsideDiameter As Double, Height As Double, Width As Double,
                                   SlotHeight As Double, SlotWidth As Double, TopWidth As Double,
                                   FlangeThickness As Double, WebThickness As Double)

        ' A SectionType outside 0-8 matches no Case, so nothing is computed or stored. Each case
        ' reads only the parameters its shape uses and ignores the rest.
        Select Case SectionType
            Case 0 '0. Circular Section
                CircularSectionCalculations(SectionLength, OutsideDiameter, InsideDiameter)

            Case 1 '1. Hexagonal Section
                HexagonalSectionCalculations(SectionLength, Height)

            Case 2 '2. Square Section
                SquareSectionCalculations(SectionLength, Width, SlotWidth)

            Case 3 '3. Rectangular Section
                RectangularSectionCalculations(SectionLength, Width, Height, SlotWidth, SlotHeight)

            Case 4 '4. Triangular Section (Isosceles Triangle)
                TriangularSectionCalculations(SectionLength, Width, Height) 'Width is the base width of the isosceles triangle while Height is the side length of the isosceles triangle

            Case 5 '5. Trapezoidal Section (Isoceles Trapezoid)
                TrapezoidalSectionCalculations(SectionLength, Width, TopWidth, Height) 'Width is the base of the trapezoid and TopWidth is the smaller width of the trapezoid while Height is the side length of the isosceles trapezoid

            Case 6 '6. I Section (Doubly Symmetrical)
                I_SectionCalculations(SectionLength, Width, TopWidth, Height, FlangeThickness, WebThickness) 'Width is the bottom flange width, TopWidth is the top flange width, Height is the height of the I-section

            Case 7 '7. L Section (Single Angle)
                L_SectionCalculations(SectionLength, Width, Height, FlangeThickness, WebThickness) 'Width is the flange width while Height is the height of the L-section

            Case 8 ' C-Section 
                C_SectionCalculations(SectionLength, Width, Height, FlangeThickness, WebThickness) 'Width is the flange width while Height is the height of the C-section

        End Select
    End Sub

    Private Sub CircularSectionCalculations(SectionLength As Double, OuterDiameter As Double, InsideDiameter As Double)
        Dim Form As New frmBeams
        ' The empty Catch discards any exception, and one thrown before the With block leaves
        ' Section1 unchanged. Zero or negative sizes do not throw: Double division by zero yields
        ' Infinity or NaN, and those values are stored as they are.
        Try
            'Calculations
            Dim SectionArea As Double = Math.PI * (OuterDiameter ^ 2 - InsideDiameter ^ 2) / 4
            ' OD 100 and ID 80 give an area of 2827.4 mm^2, I ≈ 2,898,119 and Z ≈ 57,962.
            ' InsideDiameter 0 gives the solid bar.
            Dim SectionMomentofAreaI_XX_YY As Double = Math.PI * (OuterDiameter ^ 4 - InsideDiameter ^ 4) / 64

            Dim MaximumDistanceFromNeutralAxis As Double = OuterDiameter / 2

            Dim SectionModulus_XX_YY As Double = SectionMomentofAreaI_XX_YY / MaximumDistanceFromNeutralAxis

            'TORSIONAL CALCULATIONS
            'TorsionalRigidityModulus = (J*G), where G is the shear modulus of the material
            Dim TorsionalRigidityModulus As Double = (Math.PI * (OuterDiameter ^ 4 - InsideDiameter ^ 4) / 32)

            'Torsion= (T*D)/J, where T = Torsion, D = (outer diameter/2), J = polar moment of area = Math.Pi * (OuterDiameter ^ 4 - InsideDiameter ^ 4) / 32
            'Torsion = (Torque*MaximumDistanceFromNeutralAxis)/PolarMomentofInertia 

            'Torsional Section Modulus = Torque/ AllowableYieldStress = 2*MomentOfInertiaXX/Radius
            Dim TorsionalSectionModulus As Double = TorsionalRigidityModulus / MaximumDistanceFromNeutralAxis

            With Form.Beams.Section1
                ' Inputs are in millimetres. Area is divided by 10^6 to give m^2 and centroid
                ' distances by 1000 to give m, while moments of inertia and moduli stay in mm^4
                ' and mm^3.
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX_YY
                .BendingSectionModulus_YY = SectionModulus_XX_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX_YY
                .MomentOfInertia_YY = SectionMomentofAreaI_XX_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub HexagonalSectionCalculations(SectionLength As Double, Height As Double)
        Dim Form As New frmBeams
        Try
            'The height of a hexagon is normally symbolized using "t"
            Dim T As Double = Height / 2
            Dim OuterDiameter As Double = T / 0.866009 'D = t/0.866009 : where "t" is the length of the side of the hexagon
            Dim Radius As Double = OuterDiameter

            Dim SectionArea As Double = 0.5 * (OuterDiameter * 6) * T 'SectionArea = 0.5 * (Radius *6) * t
            Dim SectionMomentofAreaI_XX_YY As Double = (5 * Math.Sqrt(3) * OuterDiameter ^ 4) / 16
            Dim SectionModulus_XX As Double = 0.625 * OuterDiameter ^ 3
            Dim SectionModulus_YY As Double = 0.5413 * OuterDiameter ^ 3

            'ASSUMPTION: TORSIONAL CALCULATIONS ASSUMPTION
            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double
            Dim TorsionalSectionModulus As Double

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = T / 1000
                .CentreOfGravity_YY = Radius / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX_YY
                .MomentOfInertia_YY = SectionMomentofAreaI_XX_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub SquareSectionCalculations(SectionLength As Double, Width As Double, SlotWidth As Double)
        Dim Form As New frmBeams
        Try

            Dim SectionArea As Double = Width ^ 2 - SlotWidth ^ 2
            ' Width 50 and SlotWidth 30 give an area of 1600, I = (6,250,000 - 810,000)/12 ≈
            ' 453,333 and Z ≈ 18,133. SlotWidth 0 gives the solid square.
            Dim SectionMomentofAreaI_XX_YY As Double = Width ^ 4 / 12 - SlotWidth ^ 4 / 12
            Dim MaximumDistanceFromNeutralAxis As Double = Width / 2
            Dim SectionModulus_XX_YY As Double = SectionMomentofAreaI_XX_YY / MaximumDistanceFromNeutralAxis

            'TORSIONAL CALCULATIONS
            Dim WallThickness As Double = (Width - SlotWidth) / 2
            ' For the same example the wall is 10, J = 0.1406*5,440,000 ≈ 764,864, and J/10 ≈
            ' 76,486.
            Dim TorsionalRigidityModulus As Double = (0.1406 * (Width ^ 4 - SlotWidth ^ 4)) 'This uses the shear stress calculation approach
            Dim TorsionalSectionModulus As Double = TorsionalRigidityModulus / WallThickness

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX_YY
                .BendingSectionModulus_YY = SectionModulus_XX_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX_YY
                .MomentOfInertia_YY = SectionMomentofAreaI_XX_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub RectangularSectionCalculations(SectionLength As Double, Width As Double, Height As Double, SlotWidth As Double, SlotHeight As Double)
        Dim Form As New frmBeams
        Try
            ' The slot is subtracted whole, so SlotWidth and SlotHeight must not exceed Width and
            ' Height, or the area and moments go negative.
            Dim SectionArea As Double = (Width * Height) - (SlotWidth * SlotHeight)

            'https://www.efxkits.us/moi-calculator-for-rectangular-section/
            Dim SectionMomentofAreaI_X_X As Double = ((Width * Height ^ 3) / 12) - (SlotWidth * SlotHeight ^ 3) / 12
            Dim SectionMomentofAreaI_Y_Y As Double = ((Width ^ 3 * Height) / 12) - (SlotWidth ^ 3 * SlotHeight) / 12

            Dim MaximumDistanceFromNeutralAxis_XX As Double = Height / 2
            Dim MaximumDistanceFromNeutralAxis_YY As Double = Width / 2

            Dim SectionModulus_XX As Double = SectionMomentofAreaI_X_X / MaximumDistanceFromNeutralAxis_XX
            Dim SectionModulus_YY As Double = SectionMomentofAreaI_Y_Y / MaximumDistanceFromNeutralAxis_YY

            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double
            ' d and e are the wall thicknesses on the width and height sides, taking the walls as
            ' equal on both sides of the slot.
            Dim d As Double = (Width - SlotWidth) / 2   'thickness 1
            Dim e As Double = (Height - SlotHeight) / 2 'thickness 2
            ' Width 100, Height 60 and a slot of 80x40 give d = e = 10, t1 = 2*10*10*90^2*50^2 =
            ' 4.05e9 and t2 = 1000 + 600 - 100 - 100 = 1400. So J ≈ 2,892,857, and over the
            ' thicker wall of 10 about 289,286. A slot as large as the outer size makes t1 and t2
            ' both zero and yields NaN.
            Dim t1 As Double = 2 * d * e * (Width - d) ^ 2 * (Height - e) ^ 2
            Dim t2 As Double = (Width * d) + (Height * e) - d ^ 2 - e ^ 2
            TorsionalRigidityModulus = (t1 / t2) 'Refer to: https://www.roymech.co.uk/Useful_Tables/Torsion/Thin_Walled.html

            Dim TorsionalSectionModulus As Double = TorsionalRigidityModulus / (GetMaximumValue(d, e))

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis_XX / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis_YY / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_X_X
                .MomentOfInertia_YY = SectionMomentofAreaI_Y_Y
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TriangularSectionCalculations(SectionLength As Double, Width As Double, Height As Double)
        Dim Form As New frmBeams
        Try
            'Isosceles Triangle Calculations (For simplicity it is assumed to be an Isosceles triangle)
            Dim SectionArea As Double = (Width * Height) / 2  ' SectionArea = (1/2 b * h) : where "b" is the base length of the triangle, and "h" is the height of the triangle
            ' Width 60 and Height 90 give an area of 2700 and Ixx = 60*90^3/36 = 1,215,000. Over
            ' two thirds of the height (60), Zxx = 20,250.
            Dim SectionMomentofAreaI_XX As Double = (Width * Height ^ 3) / 36
            ' Iyy treats the triangle as two halves about the centre line. The example gives
            ' 2*90*30^3/12 = 405,000, and Zyy = 13,500.
            Dim SectionMomentofAreaI_YY As Double = 2 * (Height * (Width / 2) ^ 3) / 12

            Dim MaximumDistanceFromNeutralAxis_XX As Double = (2 * Height) / 3  'NOTE: This value is got from drawing a line that bisects an isosceles triangle and getting the perpendicular dist from the top of the triangle to the baseline
            Dim MaximumDistanceFromNeutralAxis_YY As Double = Width / 2

            Dim SectionModulus_XX As Double = SectionMomentofAreaI_XX / MaximumDistanceFromNeutralAxis_XX
            Dim SectionModulus_YY As Double = SectionMomentofAreaI_YY / MaximumDistanceFromNeutralAxis_YY

            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double = (Width ^ 4 * Math.Sqrt(3)) / 80 '(Math.Sqrt(3) * a ^ 4) / 80    -refer to this link for where  i got this formula from: https://www.yumpu.com/en/document/read/4083708/st-moments-of-area-b-torsional-stress-and-strain
            Dim TorsionalSectionModulus As Double

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis_XX / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis_YY / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX
                .MomentOfInertia_YY = SectionMomentofAreaI_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub TrapezoidalSectionCalculations(SectionLength As Double, BaseWidth As Double, TopWidth As Double, Height As Double)
        Dim Form As New frmBeams
        Try
            Dim TopWidthReduction As Double = BaseWidth - TopWidth

            Dim SectionArea As Double = (Height * (BaseWidth + TopWidth)) / 2 'SectionArea = (Height * (BaseWidth + TopWidth))/2 :  Isosceles Trapezoid
            ' For the same example the coefficient is 37600/5760 ≈ 6.528, so Ixx ≈ 417,778 and Zxx
            ' ≈ 19,282.
            Dim SectionMomentofAreaI_XX As Double = ((6 * (TopWidth ^ 2) + 6 * TopWidth * TopWidthReduction + TopWidthReduction ^ 2) / (36 * (2 * TopWidth + TopWidthReduction))) * Height ^ 3
            Dim SectionMomentofAreaI_YY As Double = (Height * (BaseWidth + TopWidth) * (BaseWidth ^ 2 + TopWidth ^ 2)) / 48

            ' Distance from the TopWidth edge to the centroid, which is the farther edge when
            ' TopWidth is the smaller width. BaseWidth 100, TopWidth 60 and Height 40 give
            ' 260/480*40 ≈ 21.67, against about 18.33 from the base.
            Dim MaximumDistanceFromNeutralAxis_XX As Double = ((3 * TopWidth + 2 * TopWidthReduction) / (3 * (2 * TopWidth + TopWidthReduction))) * Height 'NOTE: This value is got from drawing a line that bisects a trapozium and getting the perpendicular dist from the top of the triangle to the baseline
            Dim MaximumDistanceFromNeutralAxis_YY As Double = BaseWidth / 2

            Dim SectionModulus_XX As Double = SectionMomentofAreaI_XX / MaximumDistanceFromNeutralAxis_XX
            Dim SectionModulus_YY As Double = SectionMomentofAreaI_YY / MaximumDistanceFromNeutralAxis_YY

            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double
            Dim TorsionalSectionalModulus As Double

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis_XX / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis_YY / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX
                .MomentOfInertia_YY = SectionMomentofAreaI_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionalModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub I_SectionCalculations(SectionLength As Double, BottomFlangeWidth As Double, TopFlangeWidth As Double, Height As Double, FlangeThickness As Double, WebThickness As Double)
        Dim Form As New frmBeams
        Try
            Dim Area1 As Double = (BottomFlangeWidth * FlangeThickness)
            Dim Area2 As Double = (TopFlangeWidth * FlangeThickness)
            Dim Area3 As Double = (Height - 2 * FlangeThickness) * WebThickness

            Dim SectionArea As Double = Area1 + Area2 + Area3

            ' Centroid height above the bottom face: each part's area times the height of its own
            ' centre, divided by the total area. Flanges 100x10, web 8 thick and Height 200 give
            ' (1000*5 + 1000*195 + 1440*100)/3440 = 100.
            Dim DistanceFromNeutralAxis_YAxis As Double = ((Area1 * FlangeThickness / 2) + (Area2 * (Height - FlangeThickness / 2)) + (Area3 * (FlangeThickness + (Height - 2 * FlangeThickness) / 2))) / SectionArea

            ' The same centroid expression measured down from the top face. With unequal flanges
            ' the two distances differ, and the larger one is kept below.
            Dim Y_UpperHeight As Double = Height - (((Area1 * FlangeThickness / 2) + (Area2 * (Height - FlangeThickness / 2)) + (Area3 * (FlangeThickness + (Height - 2 * FlangeThickness) / 2))) / SectionArea)

            'Set the neutral axes for the I-Section
            Dim MaximumDistanceFromNeutralAxis_XX As Double = GetMaximumValue(DistanceFromNeutralAxis_YAxis, Y_UpperHeight)  'NOTE: This value is got from drawing a line that bisects a rectangle and getting the perpendicular dist from the top of the rectangle to the bisecting line
            ' Half the wider flange is the extreme-fibre distance for YY bending.
            Dim MaximumDistanceFromNeutralAxis_YY As Double = GetMaximumValue(BottomFlangeWidth, TopFlangeWidth) / 2

            Dim SectionMomentofAreaI_XX As Double
            Dim distance_to_neutral_axis_1 As Double = DistanceFromNeutralAxis_YAxis

            Dim i_xx_1 As Double = (BottomFlangeWidth * FlangeThickness ^ 3 / 12) + (BottomFlangeWidth * FlangeThickness * (distance_to_neutral_axis_1 - FlangeThickness / 2) ^ 2)
            Dim i_xx_2 As Double = (TopFlangeWidth * FlangeThickness ^ 3 / 12) + (TopFlangeWidth * FlangeThickness * (distance_to_neutral_axis_1 - (Height - FlangeThickness / 2)) ^ 2)
            Dim i_xx_3 As Double = ((Height - 2 * FlangeThickness) ^ 3 * WebThickness / 12) + ((Height - 2 * FlangeThickness) * WebThickness * (distance_to_neutral_axis_1 - (FlangeThickness + (Height - 2 * FlangeThickness) / 2)) ^ 2)
            SectionMomentofAreaI_XX = (i_xx_1 + i_xx_2 + i_xx_3)

            Dim SectionMomentofAreaI_YY As Double
            ' Both flanges and the web are centred on the YY axis, so no parallel-axis offset
            ' term is needed.
            Dim j_xx_1 As Double = (FlangeThickness * BottomFlangeWidth ^ 3 / 12)
            Dim j_xx_2 As Double = (FlangeThickness * TopFlangeWidth ^ 3 / 12)
            Dim j_xx_3 As Double = ((Height - 2 * FlangeThickness) * WebThickness ^ 3 / 12)
            SectionMomentofAreaI_YY = (j_xx_1 + j_xx_2 + j_xx_3)

            Dim SectionModulus_XX As Double = SectionMomentofAreaI_XX / MaximumDistanceFromNeutralAxis_XX
            Dim SectionModulus_YY As Double = SectionMomentofAreaI_YY / MaximumDistanceFromNeutralAxis_YY

            'TORSIONAL CALCULATIONS
            'Refer to :::: https://www.roymech.co.uk/Useful_Tables/Torsion/Thin_Walled.html
            Dim TorsionalRigidityModulus As Double = ((BottomFlangeWidth * FlangeThickness ^ 3) + (TopFlangeWidth * FlangeThickness ^ 3) + (Height * WebThickness ^ 3)) / 3 'equaltion for 'T' is usually : T = Area*Area / Perimeter
            Dim TorsionalSectionalModulus As Double = TorsionalRigidityModulus / GetMaximumValue(FlangeThickness, WebThickness) 'SectionModulus_Torsion = Torque / AllowableShearStress_For_Thin_Walled = 2*Area*Thickness_t

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = MaximumDistanceFromNeutralAxis_XX / 1000
                .CentreOfGravity_YY = MaximumDistanceFromNeutralAxis_YY / 1000
                .MomentOfInertia_XX = SectionMomentofAreaI_XX
                .MomentOfInertia_YY = SectionMomentofAreaI_YY
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionalModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub L_SectionCalculations(SectionLength As Double, FlangeWidth As Double, Height As Double, FlangeThickness As Double, WebThickness As Double)
        Dim Form As New frmBeams
        Try
            ' The flange length leaves out the corner square, which is counted once as part of the
            ' vertical leg, so the corner is not counted twice in the area.
            Dim HorizontalLength As Double = FlangeWidth - WebThickness

            Dim HorizontalSectionArea As Double = HorizontalLength * FlangeThickness
            Dim VerticalSectionArea As Double = Height * WebThickness
            Dim SectionArea As Double = HorizontalSectionArea + VerticalSectionArea

            'The Centroids of the L-Section MUST be calculated as shown below rather than just using Centre+t/2
            Dim HorizontalCentroid As Double = FlangeThickness / 2
            Dim VerticalCentroid As Double = Height / 2

            'Refer to :: https://en.wikipedia.org/wiki/Centroid |OR|- https://www.youtube.com/watch?v=r2W2Z2BWeRk
            Dim xCentroid As Double = WebThickness + (FlangeWidth - WebThickness) / 2
            Dim yCentroid As Double = WebThickness / 2
            ' CentroidX_FromNeutralAxis is the centroid height above the flange's outer face, and
            ' CentroidY_FromNeutralAxis its distance from the web's outer face. A 100x100 angle
            ' with both thicknesses 10 gives (900*5 + 1000*50)/1900 ≈ 28.68 for both.
            Dim CentroidX_FromNeutralAxis As Double = ((HorizontalSectionArea * HorizontalCentroid) + (VerticalSectionArea * VerticalCentroid)) / SectionArea
            Dim CentroidY_FromNeutralAxis As Double = ((HorizontalSectionArea * xCentroid) + (VerticalSectionArea * yCentroid)) / SectionArea

            'Centroid from Neutral Axis
            Dim VerticalDistFromNeutralAxis_xx As Double = Height - CentroidX_FromNeutralAxis
            Dim HorizontalDistFromNeutralAxis_yy As Double = FlangeWidth - CentroidY_FromNeutralAxis

            'i_xx = I_xx = Second_moment_of_area_x_x, AreaM1 : Shape: (W-T)*F
            Dim I_12_xx As Double = ((FlangeWidth - WebThickness) * FlangeThickness ^ 3) / 12
            Dim d_xx As Double = CentroidX_FromNeutralAxis - HorizontalCentroid
            Dim I_2_xx As Double = Height ^ 3 * WebThickness / 12
            Dim d2_xx As Double = Math.Abs(VerticalCentroid - CentroidX_FromNeutralAxis) 'Absolute value
            ' For the example angle this is about 512,346 for the flange and 1,287,703 for the
            ' web, so i_xx ≈ 1,800,049 and Zxx ≈ 25,240.
            Dim i_xx As Double = ((I_12_xx) + ((HorizontalSectionArea) * d_xx ^ 2)) + (I_2_xx + ((VerticalSectionArea) * d2_xx ^ 2))


            'i_yy = I_yy = Second_moment_of_area_y_y AreaM1
            Dim I_1_yy As Double = FlangeThickness * (FlangeWidth - WebThickness) ^ 3 / 12
            Dim d_yy As Double = CentroidY_FromNeutralAxis - xCentroid
            Dim I_2_yy As Double = WebThickness ^ 3 * Height / 12
            Dim d2_yy As Double = Math.Abs(yCentroid - CentroidY_FromNeutralAxis)  'Absolute value
            Dim i_yy As Double = ((I_1_yy) + ((HorizontalSectionArea) * d_yy ^ 2)) + (I_2_yy + ((VerticalSectionArea) * d2_yy ^ 2))

            Dim SectionModulus_XX As Double = i_xx / VerticalDistFromNeutralAxis_xx
            Dim SectionModulus_YY As Double = i_yy / HorizontalDistFromNeutralAxis_yy

            'Second Moment of Area : Polar Moment
            Dim J_Polar_Total As Double = ((FlangeWidth * FlangeThickness ^ 3) + (Height * WebThickness ^ 3)) / 3

            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double = J_Polar_Total 'equaltion for 'T' is usually : T = Area*Area / Perimeter
            Dim TorsionalSectionalModulus As Double = TorsionalRigidityModulus / GetMaximumValue(FlangeThickness, WebThickness) 'SectionModulus_Torsion = Torque / AllowableShearStress_For_Thin_Walled = 2*Area*Thickness_t

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = VerticalDistFromNeutralAxis_xx / 1000
                .CentreOfGravity_YY = HorizontalDistFromNeutralAxis_yy / 1000
                .MomentOfInertia_XX = i_xx
                .MomentOfInertia_YY = i_yy
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionalModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    Private Sub C_SectionCalculations(SectionLength As Double, FlangeWidth As Double, Height As Double, FlangeThickness As Double, WebThickness As Double)
        Dim Form As New frmBeams
        Try
            Dim HorizontalLength As Double = FlangeWidth - WebThickness

            Dim HorizontalSectionArea_TopFlange As Double = HorizontalLength * FlangeThickness
            Dim VerticalSectionArea As Double = Height * WebThickness
            ' Both flanges have the same area and the same horizontal centroid, which lets i_xx
            ' and i_yy double a single flange term.
            Dim HorizontalSectionArea_BottomFlange As Double = HorizontalSectionArea_TopFlange
            Dim SectionArea As Double = HorizontalSectionArea_TopFlange + VerticalSectionArea + HorizontalSectionArea_BottomFlange

            'The Centroids of the C-Section MUST be calculated as shown below rather than just using Centre+t/2
            Dim HorizontalCentroid_TopFlange As Double = FlangeThickness / 2
            Dim VerticalCentroid As Double = Height / 2
            Dim HorizontalCentroid_BottomFlange As Double = Height - FlangeThickness / 2

            'Refer to :: https://en.wikipedia.org/wiki/Centroid |OR|- https://www.youtube.com/watch?v=r2W2Z2BWeRk
            Dim xCentroid_TopFlange As Double = WebThickness + (FlangeWidth - WebThickness) / 2
            Dim yCentroid As Double = WebThickness / 2
            Dim xCentroid_BottomFlange As Double = xCentroid_TopFlange
            ' With equal flanges centred at FlangeThickness/2 and Height - FlangeThickness/2, this
            ' always reduces to Height/2. Height 200, flanges 75x10 and web 8 give 294000/2940 =
            ' 100.
            Dim CentroidX_FromNeutralAxis As Double = ((HorizontalSectionArea_TopFlange * HorizontalCentroid_TopFlange) + (VerticalSectionArea * VerticalCentroid) + (HorizontalSectionArea_BottomFlange * HorizontalCentroid_BottomFlange)) / SectionArea
            ' For the same channel: (2*670*41.5 + 1600*4)/2940 ≈ 21.09 from the web's outer face,
            ' leaving 75 - 21.09 ≈ 53.91 to the flange tips.
            Dim CentroidY_FromNeutralAxis As Double = ((HorizontalSectionArea_TopFlange * xCentroid_TopFlange) + (VerticalSectionArea * yCentroid) + (HorizontalSectionArea_BottomFlange * xCentroid_BottomFlange)) / SectionArea

            'Centroid from Neutral Axis
            Dim VerticalDistFromNeutralAxis_xx As Double = CentroidX_FromNeutralAxis
            Dim HorizontalDistFromNeutralAxis_yy As Double = FlangeWidth - CentroidY_FromNeutralAxis


            'i_xx = I_xx = Second_moment_of_area_x_x, AreaM1 : Shape: (W-T)*F
            Dim I_12_xx As Double = ((FlangeWidth - WebThickness) * FlangeThickness ^ 3) / 12
            Dim d_xx As Double = VerticalDistFromNeutralAxis_xx - HorizontalCentroid_TopFlange
            Dim I_2_xx As Double = Height ^ 3 * WebThickness / 12
            Dim d2_xx As Double = Math.Abs(VerticalCentroid - VerticalDistFromNeutralAxis_xx) 'Absolute value
            ' Doubling holds because both flanges sit the same distance from mid-height. The
            ' example gives 2*(5,583 + 670*95^2) + 5,333,333 ≈ 17,438,000, and Zxx ≈ 174,380.
            Dim i_xx As Double = ((2 * (I_12_xx + (HorizontalSectionArea_TopFlange * d_xx ^ 2))) + (I_2_xx + (VerticalSectionArea * d2_xx ^ 2)))


            'i_yy = I_yy = Second_moment_of_area_y_y AreaM1
            Dim I_1_yy As Double = FlangeThickness * (FlangeWidth - WebThickness) ^ 3 / 12
            Dim d_yy As Double = CentroidY_FromNeutralAxis - xCentroid_TopFlange
            Dim I_2_yy As Double = WebThickness ^ 3 * Height / 12
            Dim d2_yy As Double = Math.Abs(yCentroid - CentroidY_FromNeutralAxis)  'Absolute value
            Dim i_yy As Double = 2 * (I_1_yy + (HorizontalSectionArea_TopFlange * d_yy ^ 2)) + (I_2_yy + (VerticalSectionArea * d2_yy ^ 2))

            Dim SectionModulus_XX As Double = i_xx / VerticalDistFromNeutralAxis_xx
            Dim SectionModulus_YY As Double = i_yy / HorizontalDistFromNeutralAxis_yy

            'Second Moment of Area : Polar Moment
            Dim J_Polar_Total As Double = ((2 * (FlangeWidth * FlangeThickness ^ 3)) + (Height * WebThickness ^ 3)) / 3

            'TORSIONAL CALCULATIONS
            Dim TorsionalRigidityModulus As Double = J_Polar_Total 'equaltion for 'T' is usually : T = Area*Area / Perimeter
            Dim TorsionalSectionalModulus As Double = TorsionalRigidityModulus / GetMaximumValue(FlangeThickness, WebThickness) 'SectionModulus_Torsion = Torque / AllowableShearStress_For_Thin_Walled = 2*Area*Thickness_t

            With Form.Beams.Section1
                .SectionArea = SectionArea / (10 ^ 6) 'SectionArea is in m^2
                .BendingSectionModulus_XX = SectionModulus_XX
                .BendingSectionModulus_YY = SectionModulus_YY
                .CentreOfGravity_XX = VerticalDistFromNeutralAxis_xx / 1000
                .CentreOfGravity_YY = HorizontalDistFromNeutralAxis_yy / 1000
                .MomentOfInertia_XX = i_xx
                .MomentOfInertia_YY = i_yy
                .TorsionalRigidityModulus = TorsionalRigidityModulus
                .TorsionalSectionalModulus = TorsionalSectionalModulus
            End With
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' A tie, or NaN in either argument, returns value2 because the comparison is false. It picks
    ''' the thicker wall or the wider flange.
    ''' </summary>
    Private Function GetMaximumValue(value1 As Double, value2 As Double) As Double
        If (value1 > value2) Then
            Return value1
        End If
        Return value2
    End Function

    Private Function GetMinimumValue(value1 As Double, value2 As Double) As Double
        If (value1 < value2) Then
            Return value1
        End If
        Return value2
    End Function

End Module
End Namespace
