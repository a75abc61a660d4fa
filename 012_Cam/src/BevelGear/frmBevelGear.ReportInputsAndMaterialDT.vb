' Adds the bevel gear's input values and material data to the report, as subsection entries and
' their rows. Each of the two methods fills the caller's last subsection slot, then grows that
' array by one so a blank slot is always left for the next section. Rows are written from
' lRowsStartIndex onward, and lRows grows by one after each row, so lRows must already hold a slot
' at that index. Each method returns the index of its last written row through lRowsLastIndex, so
' the caller can pass the next start index to the next section.
Option Strict Off
Option Explicit On

Imports SED = SolidEdge.Framework.Interop
Imports SEERCommon.SEERReportClass
Imports SEERModel


Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form
#Region "Declaration"
    '---BevelGear object

    'SEList1 control items

    'SEList2_1 control items

    '---Array

    '---Public variable to hold the material type to use in the report

    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Int32, ByRef lRowsLastIndex As Int32)
        Dim i As Integer
        '---Inputs
        Dim objDocument As SED.SolidEdgeDocument
        Dim indexI As Int32
        '<EhHeader>
        Try
        '</EhHeader>
        objDocument = CType(GetObject(, "SolidEdge.Application"), SED.Application).ActiveDocument
        ' The GetObject call above needs a running Solid Edge instance with an active document.
        ' Otherwise the exception reaches the caller and no rows are added.
        i = lRowsStartIndex
        ' Step back by one so that each "i = i + 1" below, including the first, lands on the next
        ' free row; the first row therefore goes at lRowsStartIndex.
        i = i - 1

        ' Use the caller's last subsection slot for this section. indexI keeps pointing at it
        ' after the ReDim, so every row below copies this section's type rather than the type of
        ' the new blank slot.
        indexI = UBound(lSubSection)
        lSubSection(indexI).SubSectionHeading = frmInput1.Text
        lSubSection(indexI).SubSectionType = SubSection.ssSub

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)


        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row1
        ' Plain numbers go through regionalObj, while angles and lengths go through the document's
        ' units of measure, so the report follows the active document's unit and precision
        ' settings.
        lRows(i).RowValue = regionalObj.FormatNumber(BevelGear.DesiredGearRatio, "")


        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row2
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(2, BevelGear.PressureAngle, BevelGear.UOM.AnglePrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row3
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(2, BevelGear.SpiralAngle, BevelGear.UOM.AnglePrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row4
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(2, BevelGear.ShaftAngle, BevelGear.UOM.AnglePrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' Each row guarded by a flag is written only when that flag is 0. Skipping a row also
        ' skips its ReDim, so the spare-slot rule still holds. For example, with lRowsStartIndex 5
        ' and no flag equal to 0, fifteen rows are written and lRowsLastIndex becomes 19. With
        ' every flag 0, twenty-four rows are written and it becomes 28.
        If ModuleFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList1_row5
            lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(1, BevelGear.Module_Renamed, BevelGear.UOM.LengthPrecision)

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row6
        ' BevelGear.Direction is used directly as an index into ArrayDirection, so it must lie
        ' within that array's bounds.
        lRows(i).RowValue = ArrayDirection(BevelGear.Direction)

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row7
        lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.ToothThicknessModificationCoefficient), "")

        ReDim Preserve lRows(UBound(lRows) + 1)

        If GearAccuracyFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList1_row8
            lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.PrecisionSpecification), "")

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        If ApplicationFactorFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList1_row10
            lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.ApplicationFactor), "")

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        If DurabilityFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList1_row11
            lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.Durability), "")
            ' This is the only row in the first section that sets RowUnit; the other values carry
            ' their units inside the formatted string, or have none.
            lRows(i).RowUnit = DurabilityLabel

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList1_row12
        lRows(i).RowValue = regionalObj.FormatNumber(BevelGear.RoughnessFactorI, "")

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' The second section is typed ssSubsub and holds the efficiency value, then one block of
        ' rows for the pinion (P values) and one for the gear (G values).
        indexI = UBound(lSubSection)
        lSubSection(indexI).SubSectionHeading = frmInput2.Text
        lSubSection(indexI).SubSectionType = SubSection.ssSubsub

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList2_row6
        lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.EffeciencyP), "")

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        ' A header row has no RowValue. The leading line break places it on its own line, apart
        ' from the rows above.
        lRows(i).RowText = vbCrLf + SEList2_header2

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList2_row1
        lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.NumberOfTeethP), "")

        ReDim Preserve lRows(UBound(lRows) + 1)

        '--- Raised for Answer
        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList2_row8
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(1, BevelGear.MountingHoleDiameterP, BevelGear.UOM.LengthPrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        '--- Raised for Answer
        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList2_row7
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(1, BevelGear.FaceWidthP, BevelGear.UOM.LengthPrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        If PowerFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList2_row3
            ' Unlike the angle and length rows, these FormatUnit calls pass no precision argument.
            lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(48, BevelGear.PowerP)

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        If SpeedFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList2_row4
            lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(12, BevelGear.SpeedP)

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        If TorqueFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList2_row5
            lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(59, BevelGear.TorqueP)

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        If UnitCorrectionFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList2_row2
            ' The formatted number is passed through the negative-sign conversion, so a negative
            ' correction is shown with a minus sign and not the localised sign.
            lRows(i).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber((BevelGear.UnitCorrectionP), ""))

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = vbCrLf + SEList2_header3

        ReDim Preserve lRows(UBound(lRows) + 1)

        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        ' The gear block reuses the pinion's row captions; only the header above tells the two
        ' blocks apart.
        lRows(i).RowText = SEList2_row1
        lRows(i).RowValue = regionalObj.FormatNumber((BevelGear.NumberOfTeethG), "")

        ReDim Preserve lRows(UBound(lRows) + 1)

        '--- Raised for Answer
        i = i + 1
        lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(i).RowText = SEList2_row8
        lRows(i).RowValue = objDocument.UnitsOfMeasure.FormatUnit(1, BevelGear.MountingHoleDiameterG, BevelGear.UOM.LengthPrecision)

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' The same UnitCorrectionFlag controls both the pinion and the gear correction rows, so
        ' either both appear or neither does.
        If UnitCorrectionFlag = 0 Then
            i = i + 1
            lRows(i).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(i).RowText = SEList2_row2
            lRows(i).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(modIOVariables.regionalObj.FormatNumber((BevelGear.UnitCorrectionG), ""))

            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        ' This is reached only when every row was written. If any step throws, the exception
        ' reaches the caller, lRowsLastIndex keeps the caller's value and the rows already written
        ' stay in place.
        lRowsLastIndex = i
        '<EhFooter>
        Exit Sub

        Catch ex As Exception
            ' Throw rethrows the original exception with its stack trace intact; the Finally block
            ' still runs before it leaves.
            Throw
        Finally
            ' Runs both on the normal Exit Sub and when an exception is rethrown, so the reference
            ' to the Solid Edge document is released either way.
            objDocument = Nothing
        End Try
        '</EhFooter>
    End Sub

    ''' <summary>
    ''' Writes six rows in a fixed order: the material name, contact stress and bending stress for
    ''' the pinion, then the same three for the gear. With lRowsStartIndex 5, the rows fill 5 to 10
    ''' and lRowsLastIndex becomes 10. There is no Try block here, so any exception goes straight to
    ''' the caller.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Int32, ByRef lRowsLastIndex As Int32)
        Dim indexI As Int32
        Dim q As Int32
        indexI = UBound(lSubSection)
        ' The material section gets an empty heading; the ssMatDT type is what marks it.
        lSubSection(indexI).SubSectionHeading = ""
        lSubSection(indexI).SubSectionType = SubSection.ssMatDT

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        q = lRowsStartIndex
        ' Same start-at-lRowsStartIndex stepping as in InitializeReportFor_Inputs.
        q = q - 1

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = AdvancedPinion & " " & MaterialCaption
        ' mat1ID and mat2ID are used directly as indexes into ArrayMaterial, so both must lie
        ' within its bounds.
        lRows(q).RowValue = ArrayMaterial(mat1ID)

        ReDim Preserve lRows(UBound(lRows) + 1)

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = MaterialContactStress
        ' Stress values are assigned as stored, without the regionalObj formatting used for the
        ' inputs; StressUnit supplies the unit separately.
        lRows(q).RowValue = BevelGear.ContactStress1
        lRows(q).RowUnit = StressUnit

        ReDim Preserve lRows(UBound(lRows) + 1)

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = MaterialBendingStress
        lRows(q).RowValue = BevelGear.BendingStress1
        lRows(q).RowUnit = StressUnit

        ReDim Preserve lRows(UBound(lRows) + 1)

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = AdvancedGear & " " & MaterialCaption
        lRows(q).RowValue = ArrayMaterial(mat2ID)

        ReDim Preserve lRows(UBound(lRows) + 1)

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = MaterialContactStress
        lRows(q).RowValue = BevelGear.ContactStress2
        lRows(q).RowUnit = StressUnit

        ReDim Preserve lRows(UBound(lRows) + 1)

        q = q + 1
        lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
        lRows(q).RowText = MaterialBendingStress
        lRows(q).RowValue = BevelGear.BendingStress2
        lRows(q).RowUnit = StressUnit

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' No ReDim follows the last row here beyond the one above, so lRows again ends with one
        ' spare slot after index q.
        lRowsLastIndex = q

    End Sub
#End Region


End Class

End Namespace
