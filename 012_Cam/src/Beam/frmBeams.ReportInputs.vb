' Builds the input-data part of a beam report by appending three headed subsections (section
' parameters, supports and loads) to arrays of subsection and row records that the caller owns.
' The one method reads the current beam from mBeams. Lengths, areas, forces and torque are
' formatted through the active Solid Edge document's UnitsOfMeasure; the other quantities go
' through regionalObj or GetStringForDecimalNumber, with an explicit unit string. Rows are written
' from lRowsStartIndex onward, each tagged with its subsection's type number, and the index of the
' final row is handed back through lRowsLastIndex. Both arrays grow by one element after every
' write, so each ends with one blank trailing slot for the next writer to fill.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic

Namespace Beam
Partial Friend Class frmBeams
	Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Precondition: lRowsStartIndex must not exceed UBound(lRows), and the last element of
    ''' lSubSection must be the free slot to fill. Worked example: lRows with UBound 0, start 0, a
    ''' rectangular section with a hole, two supports and one load. This gives 16 section rows
    ''' (indices 0 to 15), 8 support rows (16 to 23) and 8 load rows (24 to 31). lRowsLastIndex
    ''' becomes 31, and lRows ends with UBound 32, one blank spare.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim SEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            Dim linecount As Integer
            Dim Index As Integer
            ' This needs a running Solid Edge instance with an active document. Otherwise the
            ' exception is passed on to the caller, lRowsLastIndex keeps the caller's value,
            ' and any rows already written stay in the arrays.
            Dim SEApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
            ' ActiveDocument supplies the UnitsOfMeasure used by every FormatUnit call below, so
            ' those values follow whichever document is active when the report is built.
            SEDoc = SEApp.ActiveDocument
            linecount = lRowsStartIndex
            ' Starting one below the start index lets every row block pre-increment, so the first
            ' row lands exactly on lRowsStartIndex.
            linecount = linecount - 1
            ' The caller's last subsection element is the free slot; it is filled here, and the
            ' array then grows so that a new blank slot trails again.
            Index = UBound(lSubSection)

            'Beam Part Details
            lSubSection(Index).SubSectionHeading = groupSections.Text
            lSubSection(Index).SubSectionType = 1 'Beam Parameters
            ' ReDim Preserve keeps the heading just written, and Index still points at it for the
            ' rows that follow.
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            'Section Type
            linecount = linecount + 1
            ' Every row copies SubSectionType from the current heading, the only link between a
            ' row and its subsection, so these rows must be written while Index still points at
            ' heading 1.
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_Row1
            ' The text for the shape comes from SectionTypes, indexed directly by the section-type
            ' enum value.
            lRows(linecount).RowValue = SectionTypes(mBeams.Section1.SectionType)
            ' Growing by UBound rather than by linecount keeps one spare element past the last
            ' write, as long as the start index was within bounds; a start index past UBound fails
            ' on the first write with an index exception.
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Section Length
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_Row2
            ' Lengths go through the document's UnitsOfMeasure with unit-type code 1, the same
            ' code used here for diameters, widths, heights, slot sizes, support and load
            ' distances and centre of gravity. RowUnit is left unset on these rows.
            lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.SectionLength)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Only the shape-specific dimension rows vary. A section type matching none of these
            ' cases adds no rows here, and the report still gets the two rows above and the nine
            ' common rows below, 11 in all.
            Select Case mBeams.Section1.SectionType
                Case BeamSections.eSectionTpe.Circular
                    'Outside Diameter
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELCircular_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.OutsideDiameter)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' strYesNo(1) is written when Hole is True and strYesNo(0) when it is False.
                    ' Only the True branch adds the inside-diameter row, so a circular section
                    ' gives 3 shape rows with a hole and 2 without.
                    If mBeams.Section1.Hole = True Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(1)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                        'Inside Diameter
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELCircular_Row2
                        lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.InsideDiameter)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf mBeams.Section1.Hole = False Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(0)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If

                ' Hexagonal contributes a single dimension row and no hole row.
                Case BeamSections.eSectionTpe.Hexagonal
                    'Height
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELHexagonal_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Height)
                    ReDim Preserve lRows(UBound(lRows) + 1)

                Case BeamSections.eSectionTpe.Square
                    'Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELSquare_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Width)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' Square follows the circular layout: width, then the hole flag, then a
                    ' slot-width row only when there is a hole, for 3 or 2 rows.
                    If mBeams.Section1.Hole = True Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(1)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                        'Slot Wdth
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELSquare_Row2
                        lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.SlotWidth)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf mBeams.Section1.Hole = False Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(0)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If

                Case BeamSections.eSectionTpe.Rectangular
                    'Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELRectangular_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Width)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Height
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELRectangular_Row2
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Height)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' Rectangular always has width and height plus the hole flag. A hole adds slot
                    ' width and slot height, giving 5 shape rows with a hole and 3 without.
                    If mBeams.Section1.Hole = True Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(1)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                        'Slot Width
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELRectangular_Row3
                        lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.SlotWidth)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                        'Slot Height
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELRectangular_Row4
                        lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.SlotHeight)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf mBeams.Section1.Hole = False Then
                        'Hole
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SELBeamParameters_Hole
                        lRows(linecount).RowValue = strYesNo(0)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If

                ' Triangular and trapezoidal have no hole option and contribute a fixed 2 and 3
                ' rows.
                Case BeamSections.eSectionTpe.Triangular
                    'Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELTriangular_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Width)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Height
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELTriangular_Row2
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Height)
                    ReDim Preserve lRows(UBound(lRows) + 1)

                ' Trapezoidal adds a top-width row between width and height.
                Case BeamSections.eSectionTpe.Trapezoidal
                    'Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELTrapezoidal_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Width)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Top Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELTrapezoidal_Row2
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.TopWidth)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Height
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SELTriangular_Row2
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Height)
                    ReDim Preserve lRows(UBound(lRows) + 1)

                ' I-beam, L-beam and C-channel share one branch because they take the same width,
                ' height, flange and web rows.
                Case BeamSections.eSectionTpe.I_Beam, BeamSections.eSectionTpe.L_Beam, BeamSections.eSectionTpe.C_Channel
                    'Width
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SEL_ILCBeam_Row1
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Width)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Height
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SEL_ILCBeam_Row2
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.Height)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    If mBeams.Section1.SectionType = BeamSections.eSectionTpe.I_Beam Then
                        'Top Width
                        linecount = linecount + 1
                        lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                        lRows(linecount).RowText = SEL_ILCBeam_Row3
                        lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.TopWidth)
                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If
                    'Flange Thickness
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SEL_ILCBeam_Row4
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.FlangeThickness)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                    'Web Thickness
                    linecount = linecount + 1
                    lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                    lRows(linecount).RowText = SEL_ILCBeam_Row5
                    lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.WebThickness)
                    ReDim Preserve lRows(UBound(lRows) + 1)

            End Select
            'Section Area
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_SectionArea
            ' Area uses unit-type code 13 of the same document formatter, so it also follows the
            ' document's unit settings.
            lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(13, mBeams.Section1.SectionArea)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Moment of Inertia (XX-Axis)
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_MomentOfInertiaXX
            ' These section properties bypass FormatUnit. regionalObj formats the bare number, and
            ' the unit comes from a fixed string stored in RowUnit rather than from the document's
            ' units.
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.MomentOfInertia_XX, "")
            lRows(linecount).RowUnit = strUnitMomentOfInertia
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Moment of Inertia (YY-Axis)
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_MomentOfInertiaYY
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.MomentOfInertia_YY, "")
            lRows(linecount).RowUnit = strUnitMomentOfInertia
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Centre of Gravity XX
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_CentreOfGravityXX
            ' Centre-of-gravity coordinates return to the document formatter with code 1, like the
            ' dimension rows, unlike the neighbouring section properties.
            lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.CentreOfGravity_XX)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Centre of Gravity YY
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_CentreOfGravityYY
            lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Section1.CentreOfGravity_YY)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Bending Section Modulus (XX-Axis)
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_BendingSectionModulusXX
            ' Both bending section moduli share strUnitBendingSectionModulus; the two torsional
            ' values after them each get their own unit string.
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.BendingSectionModulus_XX, "")
            lRows(linecount).RowUnit = strUnitBendingSectionModulus
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Bending Section Modulus (YY-Axis)
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_BendingSectionModulusYY
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.BendingSectionModulus_YY, "")
            lRows(linecount).RowUnit = strUnitBendingSectionModulus
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Torsional Rigidity Modulus
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_TorsionalRigidityModulus
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.TorsionalRigidityModulus, "")
            lRows(linecount).RowUnit = strUnitTorsionRigidityModulus
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Torsional Sectional Modulus
            linecount = linecount + 1
            lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
            lRows(linecount).RowText = SELBeamParameters_TorsionalSectionalModulus
            lRows(linecount).RowValue = regionalObj.FormatNumber(mBeams.Section1.TorsionalSectionalModulus, "")
            lRows(linecount).RowUnit = strUnitTorsionSectionModulus
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Beam Supports
            Index = UBound(lSubSection)
            lSubSection(Index).SubSectionHeading = groupSupports.Text
            lSubSection(Index).SubSectionType = 2 'Beam Supports
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            ' mBeams.item is read 1-based, from 1 to SupportCount, and each support adds 4 rows.
            ' With no supports the loop is skipped, but the heading is still added, leaving a
            ' subsection with no rows.
            For i As Integer = 1 To mBeams.SupportCount
                'Support Number
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                ' The leading line break in the label sets each support's group of rows apart in
                ' the text.
                lRows(linecount).RowText = ControlChars.NewLine & SELSupports_Row1
                ' RowValue receives the 1-based loop counter; with Option Strict Off the Integer
                ' is converted implicitly.
                lRows(linecount).RowValue = i
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Support Distance
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELSupports_Row2
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.item(i).SupportDistance)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Is support axially rigid
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELSupports_Row3
                ' The axially-rigid and fixed flags map to strYesNo(1) when True and strYesNo(0)
                ' otherwise, using Else rather than a second test.
                If mBeams.item(i).AxiallyRigid = True Then
                    lRows(linecount).RowValue = strYesNo(1)
                Else
                    lRows(linecount).RowValue = strYesNo(0)
                End If
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Is support  fixed
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELSupports_Row4
                If mBeams.item(i).Fixed = True Then
                    lRows(linecount).RowValue = strYesNo(1)
                Else
                    lRows(linecount).RowValue = strYesNo(0)
                End If
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            'Beam Loads
            Index = UBound(lSubSection)
            ' The loads heading fills the blank slot left by the supports heading's ReDim, so the
            ' three headings sit in consecutive elements.
            lSubSection(Index).SubSectionHeading = groupLoads.Text
            lSubSection(Index).SubSectionType = 3 'Beam Loads
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            ' Loads follow the same pattern from mBeams.Loads, 1-based, with 8 rows per load. A
            ' LoadCount of zero leaves the heading with no rows.
            For i As Integer = 1 To mBeams.LoadCount
                'Load Number
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = ControlChars.NewLine & SELLoads_Row1
                lRows(linecount).RowValue = i
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Load Distance (Eccentricity in Solid Edge Beam)
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row2
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(1, mBeams.Loads(i).LoadDistance)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Radial Force XYPlane
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row3
                ' Forces use unit-type code 26 of the document formatter, shared by both radial
                ' forces and the axial force.
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(i).RadialForce_XYPlane)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Radial Force XZPlane
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row4
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(i).RadialForce_XZPlane)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'BendingMoment XYPlane
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row5
                lRows(linecount).RowValue = GetStringForDecimalNumber(mBeams.Loads(i).BendingMoment_XYPlane)
                lRows(linecount).RowUnit = strUnitNewtonMetre
                ReDim Preserve lRows(UBound(lRows) + 1)

                'BendingMoment XZPlane
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row6
                lRows(linecount).RowValue = GetStringForDecimalNumber(mBeams.Loads(i).BendingMoment_XZPlane)
                lRows(linecount).RowUnit = strUnitNewtonMetre
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Axial Force
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row7
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(26, mBeams.Loads(i).AxialForce)
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Torque
                linecount = linecount + 1
                lRows(linecount).SubSectionType = lSubSection(Index).SubSectionType
                lRows(linecount).RowText = SELLoads_Row8
                ' Torque goes through the document formatter with its own code 59, unlike the
                ' bending moments above.
                lRows(linecount).RowValue = SEDoc.UnitsOfMeasure.FormatUnit(59, mBeams.Loads(i).Torque)
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            ' linecount holds the index of the last row written, not one past it. At least 11
            ' section rows are always written, so it is never less than lRowsStartIndex + 10.
            lRowsLastIndex = linecount

        Catch ex As Exception
            ' A bare Throw rethrows the same exception with its original stack trace intact.
            Throw
        Finally
            ' Runs on both the normal path and the rethrow path, dropping the document reference
            ' before the method exits.
            SEDoc = Nothing
        End Try

    End Sub

End Class
End Namespace
