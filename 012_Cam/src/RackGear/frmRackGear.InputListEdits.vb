' Takes the text a user has just typed into a cell of one of two parameter grids, turns it into a
' number, stores it in the matching RackGear input field and writes the normalized value back into
' the same cell. Each function reads the edited cell's text and item number, and a Select Case on
' that number picks the field. The calculation grid also uses the column: column 1 feeds the rack
' fields and column 2 the pinion fields. Plain numbers go through regionalObj, while measured
' values go through the active Solid Edge document's UnitsOfMeasure, so they follow that
' document's units and display precision.
Imports System.Math

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    'Helps to collect the data from the Gearing Parameters
    Private Function CollectSELGearingParameters(ByVal hItem As Object, ByVal hColumn As Object)

        ' Errors are ignored statement by statement. If a parse throws, its assignment is skipped,
        ' so the field keeps its old value. The following format and SetItem then write that old
        ' value back, which in effect undoes the edit.
        On Error Resume Next

        ' These late-bound holders are filled by the ByRef outputs of GetItem. Of them, only
        ' selectedText and itemNo are read after the call.
        Dim resultColItem As Object
        Dim selectedText As Object
        Dim itemNo As Object
        Dim iColHandle As Object
        ' Param holds the text that is put back into the cell. It is only assigned inside a
        ' matching case.
        Dim Param As Object

        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objdoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' Attaches to an already running Solid Edge instance, whose active document supplies the
        ' unit conversions below. If no instance is running, the error is ignored and the
        ' unit-based cases leave their fields unchanged.
        objApp = GetObject(, "SolidEdge.Application")
        objdoc = objApp.ActiveDocument
        ' Reads the cell's text and item number from column 1 whatever hColumn is. The item
        ' number, not hItem, decides which field is updated.
        SELGearingParameters.GetItem(hItem, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, resultColItem, Nothing, selectedText, Nothing, itemNo, Nothing, Nothing, Nothing, Nothing, Nothing, iColHandle)
        ' Item numbers outside 1 to 7 match no case, so nothing is stored or written back.
        Select Case Convert.ToInt32(Convert.ToString(itemNo))
            Case 1
                ' Unitless value: the current field value and the typed text both go to
                ' Get_ValidLocalValue, and FormatNumber re-formats the result, so the cell shows
                ' the stored value in local number format.
                RackGear.DesiredGearRatioInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.DesiredGearRatioInp, Convert.ToString(selectedText), ""), "")
                Param = RackGear.DesiredGearRatioInp
                ' Writes the normalized text back into column 1 of the same row, matching where it
                ' was read.
                SELGearingParameters.SetItem(hItem, 1, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 2
                ' Parse and format use the same unit code and RackGear.UOM.AnglePrecision. The
                ' parsed number is stored, and the cell shows it again in the document's angle
                ' format.
                RackGear.PressureAngleInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(selectedText)))
                Param = objdoc.UnitsOfMeasure.FormatUnit(2, RackGear.PressureAngleInp, RackGear.UOM.AnglePrecision)
                ' From here on, write-back goes to hColumn rather than to the fixed column 1 used
                ' in case 1.
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 3
                ' Same round trip as case 2, but with unit code 1 and LengthPrecision, the pairing
                ' used for every length-type field in this file.
                RackGear.ModuleInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.ModuleInp, RackGear.UOM.LengthPrecision)
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 4
                RackGear.DesiredCenterDistanceInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.DesiredCenterDistanceInp, RackGear.UOM.LengthPrecision)
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 5
                ' Cases 5 to 7 repeat the regional round trip of case 1, each keeping its own
                ' field's previous value as the first argument.
                RackGear.ApplicationFactorInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.ApplicationFactorInp, Convert.ToString(selectedText), ""), "")
                Param = RackGear.ApplicationFactorInp
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 6
                RackGear.GearAccuracyInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.GearAccuracyInp, Convert.ToString(selectedText), ""), "")
                Param = RackGear.GearAccuracyInp
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 7
                RackGear.EfficiencyInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.EfficiencyInp, Convert.ToString(selectedText), ""), "")
                Param = RackGear.EfficiencyInp
                SELGearingParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
        End Select
    End Function

    ''' <summary>
    ''' Counterpart for the calculation grid. Each row has two value columns: column 1 is stored in
    ''' the rack field and column 2 in the pinion field, and the formatted value is then written
    ''' back to the column that was edited.
    ''' </summary>
    Private Function CollectSELCalculationParameters(ByVal hItem As Object, ByVal hColumn As Object)
        ' As above, a failed parse leaves the field unchanged and the old value is formatted back
        ' into the cell.
        On Error Resume Next

        Dim resultColItem As Object
        Dim selectedText As Object
        Dim itemNo As Object
        Dim iColHandle As Object
        Dim Param As Object

        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objdoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        objApp = GetObject(, "SolidEdge.Application")
        objdoc = objApp.ActiveDocument
        ' Unlike the gearing grid, the cell is read from hColumn, so the text comes from the
        ' column that was actually edited.
        SELCalculationParameters.GetItem(hItem, hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, resultColItem, Nothing, selectedText, Nothing, itemNo, Nothing, Nothing, Nothing, Nothing, Nothing, iColHandle)
        ' Item numbers outside 1 to 10 fall through with no change.
        Select Case Convert.ToInt32(Convert.ToString(itemNo))
            Case 1
                ' Example: typing into column 2 of row 1 skips this branch, updates
                ' NoOfTeethPinionInp, and SetItem writes its formatted value back to column 2.
                If CInt(hColumn) = 1 Then
                    RackGear.NoOfTeethRackInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.NoOfTeethRackInp, Convert.ToString(selectedText), ""), "")
                    Param = RackGear.NoOfTeethRackInp
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.NoOfTeethPinionInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.NoOfTeethPinionInp, Convert.ToString(selectedText), ""), "")
                    Param = RackGear.NoOfTeethPinionInp
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)

            Case 2
                If CInt(hColumn) = 1 Then
                    ' Row 2 parses and formats both columns with unit code 1 and LengthPrecision.
                    ' Rows 3 and 4 follow the same pattern.
                    RackGear.RootFilletRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.RootFilletRackInp, RackGear.UOM.LengthPrecision)
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.RootFilletPinionInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.RootFilletPinionInp, RackGear.UOM.LengthPrecision)
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 3
                If CInt(hColumn) = 1 Then
                    RackGear.MountingHoleDiaRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.MountingHoleDiaRackInp, RackGear.UOM.LengthPrecision)
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.MountingHoleDiaPinionInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.MountingHoleDiaPinionInp, RackGear.UOM.LengthPrecision)
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 4
                If CInt(hColumn) = 1 Then
                    RackGear.FaceWidthRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.FaceWidthRackInp, RackGear.UOM.LengthPrecision)
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.FaceWidthPinionInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.FaceWidthPinionInp, RackGear.UOM.LengthPrecision)
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 5
                If CInt(hColumn) = 1 Then
                    ' Row 5 is unitless and uses the regional round trip, like the tooth counts in
                    ' row 1.
                    RackGear.UnitCorrectionRackInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.UnitCorrectionRackInp, Convert.ToString(selectedText), ""), "")
                    Param = RackGear.UnitCorrectionRackInp
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.UnitCorrectionPinionInp = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(RackGear.UnitCorrectionPinionInp, Convert.ToString(selectedText), ""), "")
                    Param = RackGear.UnitCorrectionPinionInp
                End If

                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
            Case 6
                If CInt(hColumn) = 1 Then
                    ' Angular travel uses unit code 2 with AnglePrecision, the same pairing as the
                    ' pressure angle.
                    RackGear.AngularTravelRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(2, RackGear.AngularTravelRackInp, RackGear.UOM.AnglePrecision)
                ElseIf CInt(hColumn) = 2 Then
                    RackGear.AngularTravelPinionInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(2, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(2, RackGear.AngularTravelPinionInp, RackGear.UOM.AnglePrecision)
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)

            Case 7
                ' Rows 7 to 10 each have only a rack field, so only column 1 is parsed.
                If CInt(hColumn) = 1 Then
                    RackGear.LinearRackTravelRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(1, RackGear.LinearRackTravelRackInp, RackGear.UOM.LengthPrecision)
                End If
                SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)

            Case 8
                If CInt(hColumn) = 1 Then
                    ' Cycle time, linear speed and tangential force each use their own unit code,
                    ' and FormatUnit is called without a precision argument.
                    RackGear.CycleTimeRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(4, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(4, RackGear.CycleTimeRackInp)
                    ' Here SetItem sits inside the If, so an edit in any column other than 1
                    ' leaves the cell as the user typed it.
                    SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
                End If
            Case 9
                If CInt(hColumn) = 1 Then
                    ' Parsing and formatting share unit code 37, so the value shown matches the
                    ' one stored.
                    RackGear.LinearSpeedRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(37, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(37, RackGear.LinearSpeedRackInp)
                    SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
                End If
            Case 10
                If CInt(hColumn) = 1 Then
                    ' Parsing and formatting share unit code 26, so the value shown matches the
                    ' one stored.
                    RackGear.TangentialForceRackInp = Convert.ToDouble(objdoc.UnitsOfMeasure.ParseUnit(26, Convert.ToString(selectedText)))
                    Param = objdoc.UnitsOfMeasure.FormatUnit(26, RackGear.TangentialForceRackInp)
                    SELCalculationParameters.SetItem(hItem, hColumn, 5, 0, 0, Convert.ToString(Param), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, itemNo)
                End If
        End Select
    End Function

End Class
End Namespace
