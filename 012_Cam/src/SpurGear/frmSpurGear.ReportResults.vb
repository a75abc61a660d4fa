Imports SEERCommon.SEERReportClass
Imports SolidEdge.Framework.Interop
Imports PriteRa
Imports SEERModel


Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits Form

    ''' <summary>
    ''' Appends the results subsections and rows to the caller's report arrays. lRows must already
    ''' have a slot at lRowsStartIndex, and the last slot of lSubSection must be the free one to
    ''' fill. Both arrays grow by one after every write, so on return each again ends with one
    ''' unused slot. lRowsLastIndex receives the index of the last row written, not the new upper
    ''' bound.
    ''' </summary>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        ' The running application found by GetObject. It is read once, to reach ActiveDocument,
        ' and no later statement in the method uses it again.
        Dim lSEApp As SolidEdge.Framework.Interop.Application
        ' Every row that carries a unit is formatted through this document's UnitsOfMeasure rather
        ' than by a format fixed in this class. The text of a length or angle row therefore
        ' depends on which document is active when the report is built.
        Dim lDoc As SolidEdgeDocument
        ' Index of the subsection opened last. It is set to UBound(lSubSection) each time a new
        ' subsection starts, and every row copies that slot's SubSectionType. Example: arriving
        ' with UBound 2, it takes 2, 3, 4 and 5 for General Results, Strength check, Forces and
        ' Basic Dimensions. It then takes 6 to 10 when the advanced subsections are written.
        Dim lSubSectionArrayIndex As Integer
        ' Index of the last row written so far. It is the only value handed back through
        ' lRowsLastIndex, so any new row must advance it before writing, as every block here does.
        ' The same contract holds in the material and guide builders, so one builder's last index
        ' plus one can serve as the next builder's start.
        Dim lRowsArrayIndex As Integer

        ' The Catch rethrows without undoing anything. Both arrays are ByRef and are grown in
        ' place, so an error partway leaves the caller holding the rows and subsections written
        ' before it. lRowsLastIndex keeps the value it came in with.
        ' InitializeReportFor_MaterialSE trims its partial work on error; this method does not.
        Try

            ' GetObject with no path attaches to a Solid Edge instance that is already running. If
            ' none is running it throws before any row is written, and the Catch passes the error
            ' on to the caller.
            lSEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            ' Every FormatUnit call below goes through this document's UnitsOfMeasure. If there is
            ' no active document, lDoc is Nothing and the first FormatUnit call throws, and the
            ' error is passed on to the caller.
            lDoc = CType(lSEApp.ActiveDocument, SolidEdgeDocument)


            ' Starts one below the first free slot because every row block increments before it
            ' writes. Example: with lRowsStartIndex = 10, the first row lands at 10, and after
            ' three rows lRowsArrayIndex is 12.
            lRowsArrayIndex = lRowsStartIndex - 1
            ' The heading goes into the current last slot, which the caller leaves empty, and the
            ' ReDim below opens the next empty slot. Example: if lSubSection comes in with UBound
            ' 2, General Results fills slot 2 and the array grows to UBound 3.
            lSubSectionArrayIndex = UBound(lSubSection)
            'General Results
            lSubSection(lSubSectionArrayIndex).SubSectionHeading = frmGeneralResults.Text
            ' Every row from here on copies GeneralResults until the Strength check subsection is
            ' opened.
            lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.GeneralResults
            'Redim lSubSection
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' This row has no flag, so lRowsStartIndex always holds the ActualGearRatioP value.
            ' Example: with a start of 10, index 10 is this row whatever the flags say.
            lRowsArrayIndex = lRowsArrayIndex + 1
            ' Each row copies the SubSectionType of the subsection opened last rather than naming
            ' the enum itself, so rows and heading stay in step if the type set above is changed.
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            ' The numeric suffixes on the label constants do not follow row order (row12, row11,
            ' row19, row10, row1 and so on). When rows are reordered, each label and its value
            ' must be moved as a pair.
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row12
            ' Dimensionless values go through regionalObj instead of FormatUnit, so they carry no
            ' unit text. Every ratio, factor and tooth count below uses the same pairing.
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ActualGearRatioP, ""))
            ' Growing after every write keeps a spare slot at lRows(lRowsArrayIndex + 1), so the
            ' next block can increment and write without a bounds check. Dropping any one of these
            ' ReDims makes a later write land past the end, and the Catch below passes that
            ' exception on to the caller.
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Skipping this row uses no slot, so every later row in this call moves up one index.
            If NumOfModuleFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' Each flagged row in General Results is written when its flag equals
                ' AddRowAsPerGuide.DoNotAddRow; any other value leaves it out. Example with a
                ' start of 10 and both this flag and TotalUnitCorrectionFlag at DoNotAddRow: the
                ' ratio is at 10, this row at 11, the total unit correction at 12 and the contact
                ' ratio at 13.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row11
                ' The first FormatUnit argument is a unit-type code. Rows formatted with
                ' LengthPrecision all pass 1, and rows formatted with AnglePrecision all pass 2. A
                ' new row must use the code and precision that match its quantity.
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ModuleResultP, SpurGear.UOM.LengthPrecision)
                ' Each ReDim Preserve allocates an array one element longer and copies the
                ' existing elements into it. Growth is measured from the array's current upper
                ' bound, not from lRowsArrayIndex. Whatever gap the caller left between those two
                ' therefore stays the same through the whole method.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If TotalUnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' The two optional rows are tested independently. Example: with only this flag at
                ' DoNotAddRow and a start of 10, the total unit correction takes index 11, the
                ' slot the module row would have used.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row19
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TotalUnitCorrectionResultP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Contact ratio is written unconditionally. Its index is the start plus 1, 2 or 3,
            ' according to how many of the two flagged rows above were written.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row10
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ContactRatioP, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' These four angle rows are always written, in this order. All four go through code 2
            ' with AnglePrecision, including the two values whose names begin with Tan.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row1
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.TanPressureAngleP, SpurGear.UOM.AnglePrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row2
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.OperatingPressureAngleP, SpurGear.UOM.AnglePrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row3
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.TanOperatingPressureAngleP, SpurGear.UOM.AnglePrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row4
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.BaseHelixAngleP, SpurGear.UOM.AnglePrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' The helix-angle row is left out for SpurGearType.InternalGear even when
            ' HelixAngleFlag would allow it. The label comes from SEList1_row3, not from the
            ' SELGeneralResults set.
            If HelixAngleFlag = AddRowAsPerGuide.DoNotAddRow And SpurGear.Guide.GearType <> SEERSpurGuide.SpurGearType.InternalGear Then
                ' The test above uses And, which evaluates both operands. Neither operand has side
                ' effects, so the result matches AndAlso. Example: HelixAngleFlag at DoNotAddRow
                ' with GearType Independent writes this row. The same flag with InternalGear skips
                ' it, and the SELGeneralResults_row5 row takes its index.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SEList1_row3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(2, SpurGear.HelixAngleResult, SpurGear.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' The six length rows from here through RootFilletResultP are unconditional and all
            ' use code 1 with LengthPrecision. Their labels run row5 to row9 and then row20.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row5
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ProductCenterDistanceP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row6
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.TanModuleP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row7
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.CircularPitchP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row8
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.TanCircularPitchP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row9
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.BaseCircularPitchP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row20
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.RootFilletResultP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' With no flags set, this header sits at start + 12. Each optional row written above
            ' pushes it down by one, up to start + 15 when all three are written.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            ' Header rows carry text only and no RowValue. The leading NewLine starts the heading
            ' text on a new line, and the row is still stamped with the current subsection type.
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELGeneralResults_header2
            ' The header is stamped GeneralResults like the value rows. It differs from them only
            ' by its leading NewLine text and its unset RowValue.
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The pinion and gear blocks test the same flags in the same order, so both lists show
            ' the same rows.
            If NumOfTeethFlag = AddRowAsPerGuide.DoNotAddRow Then
                ' The P block holds 4 unconditional rows (FaceWidthRatioP, PowerResultP,
                ' SpeedResultP, TorqueResultP) plus up to 3 flagged ones, so it spans 4 to 7 rows.
                ' Example: with NumOfTeethFlag at DoNotAddRow and the other two flags not, it
                ' holds the teeth count followed by those four rows.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row13
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NumberOfTeethResultP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Like the helix-angle row, this label comes from the SEList2 set rather than
            ' SELGeneralResults. The G block reuses the same label.
            If FaceWidthFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SEList2_row2
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthResultP, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' FaceWidthRatioP is written even when FaceWidthFlag leaves out the FaceWidthResultP
            ' row above, so the ratio can appear on its own.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row17
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceWidthRatioP, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' UnitCorrectionFlag is separate from TotalUnitCorrectionFlag, which is tested near
            ' the top. Setting one has no effect on the other's row.
            If UnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row18
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.UnitCorrectionResultP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row14
            ' Power, speed and torque pass codes 48, 12 and 59 with no precision argument. The
            ' gear block below repeats the same codes for its matching rows.
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(48, SpurGear.PowerResultP)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row15
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(12, SpurGear.SpeedResultP)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row16
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(59, SpurGear.TorqueResultP)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' This header's index depends on all six optional rows tested so far. Example: with a
            ' start of 10 and no flag set, General Results holds header2 at 22, the P rows at 23
            ' to 26 and this header at 27.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            ' From here until Strength check the rows use the G results, in the same order as the
            ' P rows above.
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELGeneralResults_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The flags are read a second time here, and no statement in this method assigns them.
            ' Both blocks therefore hold the same number of rows. Each G row sits the same
            ' distance after header3 as its P twin sits after header2.
            If NumOfTeethFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row13
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NumberOfTeethResultG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If FaceWidthFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SEList2_row2
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthResultG, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' As in the P block, the ratio row does not depend on FaceWidthFlag.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row17
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceWidthRatioG, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)
            If UnitCorrectionFlag = AddRowAsPerGuide.DoNotAddRow Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELGeneralResults_row18
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.UnitCorrectionResultG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row14
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(48, SpurGear.PowerResultG)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row15
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(12, SpurGear.SpeedResultG)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELGeneralResults_row16
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(59, SpurGear.TorqueResultG)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Strength check
            lSubSectionArrayIndex = UBound(lSubSection)
            ' Fills the slot opened by the previous ReDim. Rows written from here on are stamped
            ' StrengthCheck.
            lSubSection(lSubSectionArrayIndex).SubSectionHeading = lblStrengthCheck.Text
            ' Example: if General Results filled slot 2, this heading fills slot 3 and the ReDim
            ' below grows lSubSection to UBound 4, ready for Forces.
            lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.StrengthCheck

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' With no flags set and a start of 10, General Results ends at 31, so this header
            ' lands at 32.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            ' The strength subsection starts with a header row before its first value. The first
            ' block uses the P results and the block after SELStrengthCheck_header3 uses the G
            ' results.
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELStrengthCheck_header2
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' SELStrengthCheck_row1 and row2 are reused unchanged in the G block, paired there
            ' with AllowableBendingLoadG and SafetyFactorBendingG.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row1
            ' Loads and stresses in this subsection all pass unit code 27.
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowableBendingLoadP)
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Safety factors are plain numbers formatted through regionalObj, like the ratios in
            ' General Results, so they carry no unit text.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row2
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.SafetyFactorBendingP, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Pitting load and its safety factor appear only when ContactStressFlag is Calculate.
            ' The gear block and the resonance-speed row use the same test.
            If ContactStressFlag = AddRowAsPerGuide.Calculate Then
                ' This flag is compared with Calculate, whereas the General Results flags add
                ' their row on DoNotAddRow. Each block in this subsection holds 3 fixed rows
                ' (header, allowable bending load, bending safety factor) plus up to 4 optional
                ' ones.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowablePittingLoadP)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row4
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.SafetyFactorPittingP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Stress rows appear only when StrengthCalculation2 is MaterialValues. Contact stress
            ' also needs StrengthCalculation to be Advanced, so Advanced without MaterialValues
            ' shows neither stress row.
            If SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.MaterialValues Then
                ' Outcomes per block: MaterialValues with Advanced adds 2 rows, MaterialValues
                ' with any other StrengthCalculation adds 1, and any other StrengthCalculation2
                ' adds none. Example: ContactStressFlag at Calculate with MaterialValues and
                ' Advanced gives the P block 7 rows; with none of these set, it has 3.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row6
                ' BendingStress1Result sits in the P block and BendingStress2Result in the G
                ' block. ContactStress1Result and ContactStress2Result follow the same split.
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.BendingStress1Result)
                ReDim Preserve lRows(UBound(lRows) + 1)
                ' The inner test uses the enum SpurStrengthCalulation, spelled as it stands. The
                ' outer test uses the separate SpurStrengthCalculation2 type.
                If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced Then
                    lRowsArrayIndex = lRowsArrayIndex + 1
                    lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                    lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row5
                    lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.ContactStress1Result)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
            End If


            ' The G header's index is fixed by the P block's optional rows. Example: with the
            ' strength header at 32, this header sits at 35 when no option is on and at 39 when
            ' all four are on.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELStrengthCheck_header3
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row1
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowableBendingLoadG)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row2
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.SafetyFactorBendingG, ""))
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' These are the same flag and tests as in the P block, so both blocks always hold the
            ' same number of rows. The subsection spans 6 to 14 rows in total.
            If ContactStressFlag = AddRowAsPerGuide.Calculate Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.AllowablePittingLoadG)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row4
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.SafetyFactorPittingG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Only the stress fields change between blocks: BendingStress2Result and
            ' ContactStress2Result replace the fields ending in 1Result.
            If SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.MaterialValues Then
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row6
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.BendingStress2Result)
                ReDim Preserve lRows(UBound(lRows) + 1)
                If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced Then
                    lRowsArrayIndex = lRowsArrayIndex + 1
                    lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                    lRows(lRowsArrayIndex).RowText = SELStrengthCheck_row5
                    lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(27, SpurGear.ContactStress2Result)
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
            End If


            'Forces
            lSubSectionArrayIndex = UBound(lSubSection)
            ' The force rows are written once for the pair and are not split into P and G blocks.
            lSubSection(lSubSectionArrayIndex).SubSectionHeading = GroupBoxForces.Text
            ' Forces holds 5 unconditional rows and one optional row, so it spans 5 or 6 rows, and
            ' it has no header rows. The headings of the first four subsections come from the Text
            ' of form controls. The advanced headings come from caption fields.
            lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.Forces

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The label order here is row1, row2, row4, row5, the optional row6 and then row3, so
            ' the suffixes do not give positions.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELForces_row1
            ' All force rows pass unit code 26.
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.TangentialForce)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELForces_row2
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.RadialForce)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELForces_row4
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.NormalForce)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELForces_row5
            ' Circumferential velocity is formatted as a plain number, so its unit text comes from
            ' RowUnit. All other rows in this method leave RowUnit unset.
            lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.CircumferentialVelocity, ""))
            lRows(lRowsArrayIndex).RowUnit = SELForces_row5_unit
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' Resonance speed needs both ContactStressFlag set to Calculate and stdChoosen not
            ' equal to 1. AndAlso skips the stdChoosen test when the first test fails.
            If ContactStressFlag = AddRowAsPerGuide.Calculate AndAlso stdChoosen <> 1 Then
                ' The value goes through code 12, the same code the General Results speed rows
                ' use. With stdChoosen equal to 1 this row is skipped even when ContactStressFlag
                ' is Calculate, and axial force moves up one index.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = SELForces_row6
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(12, SpurGear.ResonanceSpeed)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Axial force is written after the optional resonance-speed row, so its index depends
            ' on whether that row was added.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELForces_row3
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.AxialForce)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Basic Dimensions
            lSubSectionArrayIndex = UBound(lSubSection)
            ' Basic Dimensions reuses the General Results headers SELGeneralResults_header2 and
            ' header3 for its P and G blocks.
            lSubSection(lSubSectionArrayIndex).SubSectionHeading = GroupBoxBasicDimensions.Text
            ' Basic Dimensions has no flags. It always writes 20 rows: a header and 9 values for
            ' the P results, then the same for the G results. Example: if Forces ended at index
            ' 50, this subsection fills 51 to 70.
            lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.BasicDimensions

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The header text is shared with General Results, but the row is stamped
            ' BasicDimensions. The same words therefore head blocks in two subsections that differ
            ' only by type.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELGeneralResults_header2
            ReDim Preserve lRows(UBound(lRows) + 1)
            ' BaseDiameterP comes first even though its label is SELBasicDimensions_row8. The
            ' chordal group below likewise puts row9 after row6.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row8
            ' The P block lists base, outside, pitch, root and working pitch diameters, then the
            ' chordal values and tooth thickness. The G block below keeps the same order and
            ' labels.
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.BaseDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row1
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.OutsideDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row2
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row3
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.RootDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row4
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.WorkPitchDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The three chordal rows and the tooth-thickness row after them all use code 1 with
            ' LengthPrecision, the same as the diameters above.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row5
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row6
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessHeightP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row9
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalDimensionP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row7
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ToothThicknessP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Nothing in this subsection is optional, so the G header always sits 10 rows after
            ' the P header.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & SELGeneralResults_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Each G row must match its P twin in label and position. Adding a row to only one
            ' block shifts every later G row away from its P twin.
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row8
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.BaseDiameterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row1
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.OutsideDiameterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row2
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchDiameterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row3
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.RootDiameterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row4
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.WorkPitchDiameterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row5
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row6
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalThicknessHeightG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row9
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ChordalDimensionG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)
            lRowsArrayIndex = lRowsArrayIndex + 1
            lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
            lRows(lRowsArrayIndex).RowText = SELBasicDimensions_row7
            lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.ToothThicknessG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Advanced Formulae 1 of 3
            If btnAdvanced.Enabled Then
                ' The three advanced-formulae subsections and both gear-parameter subsections are
                ' added only while btnAdvanced is enabled, as read from the form when the report
                ' is built. When it is disabled, Basic Dimensions is the last subsection written,
                ' followed only by the free slot.
                lSubSectionArrayIndex = UBound(lSubSection)
                ' Enabled is read once, and the advanced part is written or skipped as a whole.
                ' When written, it adds 5 subsections and exactly 40 rows: 8, 11 and 12 for the
                ' three formulae subsections, 3 for GearParamFrame1 and 6 for GearParamFrame2.
                ' Example: starting from slot 6, these fill slots 6 to 10 and leave UBound 11.
                lSubSection(lSubSectionArrayIndex).SubSectionHeading = AdvancedFrame1Caption
                lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.AdvancedFormulae1

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' The rows under AdvancedPinion read the P results and those under AdvancedGear
                ' read the G results. The three factor labels repeat in the same order in each
                ' block.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                ' The header rows AdvancedPinion and AdvancedGear split each advanced subsection
                ' into a P block and a G block.
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedPinion
                ReDim Preserve lRows(UBound(lRows) + 1)
                ' Every value in the three advanced-formulae subsections is a plain number
                ' formatted through regionalObj and carries no unit text. FormatUnit is not used
                ' again until GearParamFrame1.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedDynaFactor
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.DynaFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedFaceLoadFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceLoadFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedTransverseLoadFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TransverseLoadFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedGear
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedDynaFactor
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.DynaFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedFaceLoadFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FaceLoadFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedTransverseLoadFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.TransverseLoadFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Advanced Formulae 2 of 3
                lSubSectionArrayIndex = UBound(lSubSection)
                ' This subsection's 11 rows are 7 values with no P or G variant, then
                ' AdvancedPinion with one value, then AdvancedGear with one value.
                lSubSection(lSubSectionArrayIndex).SubSectionHeading = AdvancedFrame2Caption
                lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.AdvancedFormulae2

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' The values in this group have no P or G variant, so they are listed once before
                ' the per-gear life factors.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedElasticityFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ElasticityFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedZoneFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ZoneFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedContactRatioFactC
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ContactRatioFactorContact, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedLubricantFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LubricantFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedVelocityFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.VelocityFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedHelixAngleFactC
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.HelixAngleFactorContact, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedWorkHardenFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.WorkHardenFactor, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                ' Each per-gear block here holds a single row after its header: LifeFactorContactP
                ' or LifeFactorContactG.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedPinion
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedLifeFactC
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorContactP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedGear
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedLifeFactC
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorContactG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                'Advanced Formulae 3 of 3
                lSubSectionArrayIndex = UBound(lSubSection)
                ' This subsection's 12 rows are 2 values with no P or G variant, then a header
                ' plus 4 P values, then a header plus 4 G values.
                lSubSection(lSubSectionArrayIndex).SubSectionHeading = AdvancedFrame3Caption
                lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.AdvancedFormulae3

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' The bending helix-angle and contact-ratio factors have no P or G variant, so
                ' they are listed once before the per-gear blocks.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedHelixAngleFactB
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.HelixAngleFactorBending, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedContactRatioFactB
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.ContactRatioFactorBending, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedPinion
                ReDim Preserve lRows(UBound(lRows) + 1)
                ' Both blocks keep the order FormFactor, StressCorrectFactor, LifeFactorBending,
                ' NotchFactor. A new factor must be added to both blocks at the same place.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedFormFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FormFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedStressCorrectFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.StressCorrectFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedLifeFactB
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorBendingP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedNotchFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NotchFactorP, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & AdvancedGear
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedFormFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.FormFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedStressCorrectFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.StressCorrectFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedLifeFactB
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.LifeFactorBendingG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = AdvancedNotchFact
                lRows(lRowsArrayIndex).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(SpurGear.NotchFactorG, ""))
                ReDim Preserve lRows(UBound(lRows) + 1)


                'Gear Parameters
                lSubSectionArrayIndex = UBound(lSubSection)
                ' The three deviation rows here have no P or G variant, so this subsection has no
                ' pinion or gear headers, unlike GearParamFrame2.
                lSubSection(lSubSectionArrayIndex).SubSectionHeading = GearParamFrame1Caption
                ' Example: with AdvancedFormulae1 in slot 6, this heading fills slot 9 and
                ' GearParamFrame2 below fills slot 10.
                lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.GearParamFrame1

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                ' No header precedes these 3 rows, so the first row of this subsection is a value
                ' row.
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame1Label1
                ' All three values are formatted with code 1 and LengthPrecision, including the
                ' ones whose names mention the helix angle.
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationHelixAngle, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame1Label2
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationHelixAngleFx, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame1Label3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationHelixAngleFy, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lSubSectionArrayIndex = UBound(lSubSection)
                lSubSection(lSubSectionArrayIndex).SubSectionHeading = GearParamFrame2Caption
                ' The 6 rows are the GearParamPinion header, two P values, the GearParamGear
                ' header and two G values.
                lSubSection(lSubSectionArrayIndex).SubSectionType = SubSection.GearParamFrame2

                ReDim Preserve lSubSection(UBound(lSubSection) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                ' GearParamPinion and GearParamGear split this subsection the same way
                ' AdvancedPinion and AdvancedGear do above.
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & GearParamPinion
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame2Label2
                ' The axial and basic pitch deviations use code 1 with LengthPrecision, the same
                ' as the three rows in GearParamFrame1.
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationAxialPitchP, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame2Label3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationBasicPitchP, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = ControlChars.NewLine & GearParamGear
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame2Label2
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationAxialPitchG, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
                lRowsArrayIndex = lRowsArrayIndex + 1
                lRows(lRowsArrayIndex).SubSectionType = lSubSection(lSubSectionArrayIndex).SubSectionType
                lRows(lRowsArrayIndex).RowText = GearParamFrame2Label3
                lRows(lRowsArrayIndex).RowValue = lDoc.UnitsOfMeasure.FormatUnit(1, SpurGear.LmtDeviationBasicPitchG, SpurGear.UOM.LengthPrecision)
                ' This last ReDim leaves the spare slot after the final row. Totals: with every
                ' option off and btnAdvanced disabled, 53 rows are written, so a start of 10
                ' returns 62. With every option on and btnAdvanced enabled, 111 rows are written,
                ' so a start of 10 returns 120.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            ' Records the last written index; UBound(lRows) is one higher because of the spare
            ' slot. Any exception skips this line and is passed on to the caller.
            lRowsLastIndex = lRowsArrayIndex

        Catch ex As Exception
            ' Throw with no operand rethrows the same exception with its original stack trace, and
            ' the Finally still runs before control leaves the method. The caller receives the
            ' exception raised by the failing GetObject, FormatUnit call or array write itself.
            Throw
        Finally
            ' Runs whether or not the method succeeded. Only the document reference is cleared
            ' here.
            lDoc = Nothing
        End Try
    End Sub



End Class
End Namespace
