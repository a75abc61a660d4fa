' Builds the input rows of a column report: a first subsection lists the cross-section type, the
' column length, the dimensions of the chosen section, the moments of inertia, the centres of
' gravity and the bending section moduli, and a second subsection lists the loads. Rows go into
' caller-owned arrays passed ByRef. Each write is followed by a ReDim Preserve that adds one
' element, so the array stays one slot ahead of the next write. Most values are formatted through
' the units of measure of the running Solid Edge application's active document, and some through
' regionalObj or CStr. The index of the last row written is returned to the caller.
Option Strict Off
Option Explicit On

Imports OM = Column

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form
#Region "Report"
    ''' <summary>
    ''' Appends the "column parameters" and "loads" subsections to lSubSection and their rows to
    ''' lRows, starting at lRowsStartIndex. The last slot of lSubSection and slot lRowsStartIndex of
    ''' lRows must already exist, because the first writes go there before any growth. On success
    ''' lRowsLastIndex receives the final row index. On failure it is left unchanged.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lRowIndex As Integer, lSubSectionIndex As Integer, objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Attaches to an already running Solid Edge instance. If none is running, or if there
            ' is no active document, the exception is caught below and no rows are reported as
            ' added.
            objDoc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
            ' Starts one below the first slot because every row block pre-increments lRowIndex
            ' before writing. The first row therefore lands exactly on lRowsStartIndex.
            lRowIndex = lRowsStartIndex - 1

            ' Fills the current last element of the subsection array. Growing the array afterwards
            ' leaves a fresh empty slot for the next subsection, the loads heading filled further
            ' down.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = Me.groupColumnParameters.Text
            ' Type 1 tags this subsection, and each of its rows copies the tag so the rows can be
            ' matched to their heading.
            lSubSection(lSubSectionIndex).SubSectionType = 1

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_Row1
            ' The section type enum is converted to an integer and used as an index into
            ' strSectionType to produce the displayed name.
            lRows(lRowIndex).RowValue = strSectionType(CInt(mColumns.Sections.SectionType))

            ' Adds the spare slot the next pre-increment writes into. Without it the next
            ' assignment would fall outside the array, and the catch would end the method with a
            ' truncated report.
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_Row2
            ' Unit code 1 is used for the column length, for every section dimension and for both
            ' centre-of-gravity values in this method.
            lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.ColumnLength)

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Adds only the dimension rows that apply to the current section shape. With no Case
            ' Else, a section type not listed here adds no dimension rows, and the method goes
            ' straight on to the common rows below.
            Select Case mColumns.Sections.SectionType
                Case OM.ColumnSections.eSectionTpe.Circular
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELCircular_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.OutsideDiameter)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' With a hole, a "yes" row is added followed by the inside diameter. Without
                    ' one, only a "no" row is added. The ElseIf test is the exact complement, so
                    ' one branch always runs.
                    If mColumns.Sections.Hole Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(1)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELCircular_Row2
                        lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.InsideDiameter)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf Not (mColumns.Sections.Hole) Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(0)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If
                ' The hexagonal case reports a single dimension and has no hole row.
                Case OM.ColumnSections.eSectionTpe.Hexagonal
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELHexagonal_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                Case OM.ColumnSections.eSectionTpe.Square
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELSquare_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' For a square section, the hole case reports SlotWidth as its second
                    ' dimension.
                    If mColumns.Sections.Hole Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(1)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELSquare_Row2
                        lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotWidth)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf Not (mColumns.Sections.Hole) Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(0)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If
                Case OM.ColumnSections.eSectionTpe.Rectangular
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELRectangular_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELRectangular_Row2
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    ' For a rectangular section, a hole adds two rows, SlotWidth and SlotHeight,
                    ' after the yes row.
                    If mColumns.Sections.Hole Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(1)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELRectangular_Row3
                        lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotWidth)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELRectangular_Row4
                        lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotHeight)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    ElseIf Not (mColumns.Sections.Hole) Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SELColumnParameters_Hole
                        lRows(lRowIndex).RowValue = strYesNo(0)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If
                ' The triangular case reports Width and Height and has no hole option.
                Case OM.ColumnSections.eSectionTpe.Triangular
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELTriangular_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELTriangular_Row2
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                ' The trapezoidal case reports Width, TopWidth and Height, in that order.
                Case OM.ColumnSections.eSectionTpe.Trapezoidal
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELTrapezoidal_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SELTrapezoidal_Row2
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    ' The height row reuses the triangular height label text rather than a
                    ' trapezoid-specific one.
                    lRows(lRowIndex).RowText = SELTriangular_Row2
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                ' I-beam, L-beam and C-channel share the width, height, flange and web rows. Only
                ' the I-beam adds a TopWidth row between height and flange thickness.
                Case OM.ColumnSections.eSectionTpe.I_Beam, OM.ColumnSections.eSectionTpe.L_Beam, OM.ColumnSections.eSectionTpe.C_Channel
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SEL_ILCBeam_Row1
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SEL_ILCBeam_Row2
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    If (mColumns.Sections.SectionType = OM.ColumnSections.eSectionTpe.I_Beam) Then
                        lRowIndex = lRowIndex + 1
                        lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                        lRows(lRowIndex).RowText = SEL_ILCBeam_Row3
                        lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.TopWidth)

                        ReDim Preserve lRows(UBound(lRows) + 1)
                    End If
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SEL_ILCBeam_Row4
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.FlangeThickness)

                    ReDim Preserve lRows(UBound(lRows) + 1)
                    lRowIndex = lRowIndex + 1
                    lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                    lRows(lRowIndex).RowText = SEL_ILCBeam_Row5
                    lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.WebThickness)

                    ReDim Preserve lRows(UBound(lRows) + 1)
            End Select

            ' These rows follow every section type. The moment-of-inertia and section-modulus
            ' values go through regionalObj.FormatNumber and set RowUnit explicitly, while the
            ' FormatUnit rows leave RowUnit unset.
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_MomentOfInertiaXX
            lRows(lRowIndex).RowValue = regionalObj.FormatNumber(mColumns.Sections.MomentOfInertia_XX, "")
            lRows(lRowIndex).RowUnit = strUnitMomentOfInertia

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_MomentOfInertiaYY
            lRows(lRowIndex).RowValue = regionalObj.FormatNumber(mColumns.Sections.MomentOfInertia_YY, "")
            lRows(lRowIndex).RowUnit = strUnitMomentOfInertia

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_CentreOfGravityXX
            ' Centre-of-gravity values are formatted with the same unit code as the dimensions,
            ' unlike the inertia and modulus rows around them.
            lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.CentreOfGravity_XX)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_CentreOfGravityYY
            lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.CentreOfGravity_YY)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_BendingSectionModulusXX
            lRows(lRowIndex).RowValue = regionalObj.FormatNumber(mColumns.Sections.BendingSectionModulus_XX, "")
            lRows(lRowIndex).RowUnit = strUnitBendingSectionModulus

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELColumnParameters_BendingSectionModulusYY
            lRows(lRowIndex).RowValue = regionalObj.FormatNumber(mColumns.Sections.BendingSectionModulus_YY, "")
            lRows(lRowIndex).RowUnit = strUnitBendingSectionModulus

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Picks up the spare subsection slot created after the first heading. The loads rows
            ' are tagged with type 2 so they group under the loads heading.
            lSubSectionIndex = UBound(lSubSection)
            lSubSection(lSubSectionIndex).SubSectionHeading = Me.groupLoads.Text
            lSubSection(lSubSectionIndex).SubSectionType = 2

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELLoads_Row1
            ' Unit code 27 is used below for the elastic modulus; the axial force here uses unit
            ' code 26.
            lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(26, mColumns.MaximumAxialForce)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELLoads_Row2
            ' The end-condition coefficient and the safety factor are converted with CStr. This
            ' applies current-culture number formatting with no unit and no regionalObj handling.
            lRows(lRowIndex).RowValue = CStr(mColumns.CoefficientOfEndCondition)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowIndex = lRowIndex + 1
            lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
            lRows(lRowIndex).RowText = SELLoads_Row3
            lRows(lRowIndex).RowValue = CStr(mColumns.SafetyFactor)

            ReDim Preserve lRows(UBound(lRows) + 1)
            ' The modulus-of-elasticity row appears only when DesignCriteria equals 2. For any
            ' other value the loads subsection ends with the safety factor.
            If mColumns.DesignCriteria = 2 Then
                lRowIndex = lRowIndex + 1
                lRows(lRowIndex).SubSectionType = lSubSection(lSubSectionIndex).SubSectionType
                lRows(lRowIndex).RowText = SELLoads_Row4
                ' Dividing by 10 ^ -6 multiplies the stored value by 1,000,000 before unit
                ' formatting. For example, a stored 0.2 is passed to FormatUnit as 200000.
                lRows(lRowIndex).RowValue = objDoc.UnitsOfMeasure.FormatUnit(27, mColumns.MaterialModulusOfElasticity / (10 ^ -6))

                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Reports the last filled index. The arrays keep one empty trailing slot beyond it.
            ' For example, starting at 5 with a circular section that has a hole gives rows 5 to
            ' 18, and 19 when DesignCriteria is 2, so 19 is returned in that case.
            lRowsLastIndex = lRowIndex
            Exit Sub
        Catch ex As Exception
            ' Any failure part-way leaves the rows written so far in the arrays, but
            ' lRowsLastIndex keeps its incoming value. A caller relying on that index will not see
            ' the partial rows.
            Exit Sub
        Finally
            ' Runs on both the success and the failure path. It drops this method's reference to
            ' the Solid Edge document without closing the document.
            objDoc = Nothing
        End Try
    End Sub
#End Region
End Class
End Namespace
