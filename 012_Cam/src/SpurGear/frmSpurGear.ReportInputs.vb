' Builds the input-parameter part of a gear report by appending headings and rows to two arrays
' owned by the caller. Values come from the form's SpurGear model. Some are formatted through the
' active Solid Edge document's units of measure, and others through regionalObj's number
' formatting. Three subsections are added in turn, and each row is tagged with the type of the
' subsection that was current when it was written, which is what ties rows to their heading. Many
' rows are written only when a matching form value is 0, so the row count varies, and the caller
' reads lRowsLastIndex to learn where the rows end.
Option Explicit On

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

#Region "Report"
    '******************************************************************************************************************
    'Code for Report of Gears

    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        ' Declared outside the Try so that the Finally block can still reach and clear it.
        Dim objSEdoc1 As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            Dim objSolidEdge1 As SolidEdge.Framework.Interop.Application
            ' With an empty path, GetObject attaches to the running Solid Edge instance. If none
            ' is running it raises an error, which the Catch passes on to the caller.
            objSolidEdge1 = GetObject(, "SolidEdge.Application")
            ' Every FormatUnit call below goes through this document's UnitsOfMeasure, so those
            ' values are shown in that document's unit settings rather than the form's.
            objSEdoc1 = objSolidEdge1.ActiveDocument

            Dim i, j As Integer
            i = lRowsStartIndex

            ' The index starts one below lRowsStartIndex because every row is written after a
            ' pre-increment, so the first row lands exactly on lRowsStartIndex; for example, a
            ' start of 5 gives i = 4 here and a first row at 5.
            i = i - 1

            ' The last slot of lSubSection is treated as an empty spare: it is filled here and
            ' then the array is grown by one, so the array always ends in one unused slot for the
            ' next heading. ReDim Preserve replaces the array, which is why both arrays come in
            ' ByRef.
            j = UBound(lSubSection)
            lSubSection(j).SubSectionHeading = groupBoxDesignPara1.Text
            lSubSection(j).SubSectionType = SEERCommon.SEERReportClass.SubSection.SubSectionName
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            i = i + 1
            ' Copying the current subsection's type onto the row is the only link between a row
            ' and its heading.
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = SEList1_row1
            lRows(i).RowValue = SpurGear.DesiredGearRatio
            ' Growing lRows by one after each write keeps a free slot at i + 1 for the next row,
            ' so writes never run past the end as long as lRows already has a slot at
            ' lRowsStartIndex when the method is called.
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = SEList1_row2
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(2, SpurGear.PressureAngle, SpurGear.UOM.AnglePrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Each optional row follows the same pattern: it is written only when its flag is 0,
            ' and otherwise i and lRows are left untouched. If every optional flag in this
            ' subsection is nonzero, only gear ratio, pressure angle and root fillet are written,
            ' which is three rows.
            If HelixAngleFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row3
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(2, SpurGear.HelixAngle, SpurGear.UOM.AnglePrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If NumOfModuleFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row4
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.Module_Renamed, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If CenterDistanceFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row5
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.CentreDistance, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If HelixAngleDirectionFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row6
                ' Direction is used directly as an index into arrayDirection, so it must be within
                ' that array's bounds or the lookup raises an error that is passed on to the
                ' caller.
                lRows(i).RowValue = arrayDirection(Me.SpurGear.Direction)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = SEList1_row7
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.RootFillet, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The accuracy row, labelled with SEList1_row9, is written before the SEList1_row8
            ' row, so report order follows the code and not the label numbering.
            If GearAccuracyFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row9
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.GearAccuracy, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If TotalUnitCorrectionFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row8
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.TotalUnitCorrection, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If ApplicationFactorFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row10
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.ApplicationFactor, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If PinionMountConstantFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row11
                ' Unlike the other plain numbers, this formatted value is also passed through
                ' regionalObj's negative-sign conversion before it is stored.
                lRows(i).RowValue = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(SpurGear.MountingConstant, "")))
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' This row depends on the value of ToothRootFactor being 0 rather than on a separate
            ' flag.
            If ToothRootFactor = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList1_row14
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.AdvancedRoughnessFactor, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' The second heading again takes the spare last slot left by the previous ReDim and
            ' leaves a new spare behind it.
            j = UBound(lSubSection)
            lSubSection(j).SubSectionHeading = groupBoxDesignPara2.Text
            lSubSection(j).SubSectionType = SEERCommon.SEERReportClass.SubSection.SubSectionOptions
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = SEList2_row7
            ' The pinion efficiency row is always written, whatever the flags.
            lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.EffeciencyP, "")
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            ' Header rows set only RowText, and RowValue keeps the structure's default. The
            ' leading line break puts a blank line before the heading text.
            lRows(i).RowText = vbCrLf & SEList2_header2
            ReDim Preserve lRows(UBound(lRows) + 1)

            If NumOfTeethFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row1
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.NumberOfTeethP, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' The pinion's mounting hole diameter is always reported, while the gear's matching
            ' row below depends on the guide's gear type.
            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = SEList2_row10
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MountingHoleDiameterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            If FaceWidthFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row2
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthP, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If PowerFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row4
                ' Power, speed and torque pass no precision argument, so FormatUnit's own default
                ' precision applies to them.
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(48, SpurGear.PowerP)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If SpeedFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row5
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(12, SpurGear.SpeedP)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If


            If TorqueFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row6
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(59, SpurGear.TorqueP)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' ContactStressFlag controls both the contact and the bending size-factor rows, for
            ' the pinion here and again for the gear below.
            If ContactStressFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row8
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactP, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If ContactStressFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row9
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingP, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = vbCrLf & SEList2_header3
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The gear block repeats the pinion's labels (SEList2_row1, row2, row8, row9) with the
            ' G-suffixed values, so the two blocks are told apart only by the header rows written
            ' before them.
            If NumOfTeethFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row1
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.NumberOfTeethG, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' The gear mounting hole row is added only when the guide's GearType is gear; for any
            ' other component type it is left out.
            If SpurGear.Guide.GearType = SEERModel.SpurGearStructure.ComponentType.gear Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row10
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MountingHoleDiameterG, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If FaceWidthFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row2
                lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.FaceWidthG, SpurGear.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If ContactStressFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row8
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorContactG, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            If ContactStressFlag = 0 Then
                i = i + 1
                lRows(i).SubSectionType = lSubSection(j).SubSectionType
                lRows(i).RowText = SEList2_row9
                lRows(i).RowValue = regionalObj.FormatNumber(SpurGear.AdvancedSizeFactorBendingG, "")
                ReDim Preserve lRows(UBound(lRows) + 1)

            End If

            ' The third subsection is marked as a table type, and every row under it is written
            ' unconditionally: two header rows and three values each for pinion and gear, which is
            ' eight rows.
            j = UBound(lSubSection)
            lSubSection(j).SubSectionHeading = PMCFormCaption
            lSubSection(j).SubSectionType = SEERCommon.SEERReportClass.SubSection.SubSectionTable
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Pinion and gear are separated by header rows with no value, each starting with a
            ' line break.
            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = vbCrLf & PMCPinion
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCPitchOfBearing
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchOfBearingP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCMoveFromShaftCenter
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MoveFromShaftCenterP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCMediumShaftDia
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MediumShaftDiaP, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)


            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = vbCrLf & PMCGear
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCPitchOfBearing
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.PitchOfBearingG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCMoveFromShaftCenter
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MoveFromShaftCenterG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            i = i + 1
            lRows(i).SubSectionType = lSubSection(j).SubSectionType
            lRows(i).RowText = PMCMediumShaftDia
            lRows(i).RowValue = objSEdoc1.UnitsOfMeasure.FormatUnit(1, SpurGear.MediumShaftDiaG, SpurGear.UOM.LengthPrecision)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' lRowsLastIndex receives the index of the last row actually written, not
            ' UBound(lRows), which is one higher because of the spare slot. For example, a start
            ' of 5 with twelve rows written gives 16.
            lRowsLastIndex = i

        Catch ex As Exception
            ' The bare Throw passes the original exception on with its stack trace. If an error is
            ' raised partway through, rows and headings written so far stay in the ByRef arrays,
            ' but lRowsLastIndex is not updated.
            Throw
        Finally
            ' The reference is released in Finally, so it is also cleared when an error was
            ' raised above.
            objSEdoc1 = Nothing
        End Try

    End Sub

#End Region

End Class
End Namespace
