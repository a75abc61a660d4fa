' Applies in-place edits from the form's two grids, SEList1 and SEList2, to the shared BevelGear
' values and writes each value back to its cell in normalised text. Each handler reads the edited
' row's text and its icon number, and the icon number, not the row's position, decides which
' parameter is updated. Angles, lengths, power and speed go through the active Solid Edge
' document's unit parser and formatter, while plain numbers go through regionalObj for
' locale-aware parsing and formatting. Edits to values that the second grid depends on rebuild it
' through buildSElist2.
Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    '    stores the current unit for row 5 of the second attribute table

    Private Sub CollectSEList1(ByVal hItem As Object, ByVal hColumn As Object)
        '    OBJECT = SE APPLICATION

        Dim oletypeObjectSE As SolidEdge.Framework.Interop.Application
        Dim oDocSE As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' GetObject with an empty path attaches to an already running Solid Edge instance. Here it
        ' is outside the Try, so a failure propagates to the caller.
        oletypeObjectSE = GetObject(, "SolidEdge.Application")
        ' The active document supplies the UnitsOfMeasure used below, so parsing and display
        ' follow that document's unit settings.
        oDocSE = oletypeObjectSE.ActiveDocument

        '    INCLUDE THE FOLLOWING OBJECT VARIABLES
        Dim stritem As Object
        Dim strvalue As Object
        Dim stricon As Object
        Dim strvalue_unit As Object

        'Get the root head item
        Dim HeadPositon As Object
        HeadPositon = SEList1.GetRootHeadPosition

        Dim hitemS As Object
        hitemS = hItem

        Try

            ' Reads column 1 (the value column) of the edited row and returns the cell text, the
            ' icon number and the unit text through the ByRef slots. Any exception here is
            ' swallowed, leaving those variables as they were.
            SEList1.GetItem(hitemS, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, stritem, Nothing, strvalue,
                            Nothing, stricon, Nothing, Nothing, Nothing,
                            Nothing, Nothing, strvalue_unit)
        Catch ex As Exception
        End Try

        ' The icon number stored with each row identifies the parameter. Every branch writes it
        ' back in SetItem's last argument so that later edits of the row still resolve to the same
        ' case.
        Select Case System.Convert.ToInt32(System.Convert.ToString(stricon))
            Case 1
                ' Get_ValidLocalValue takes the current value as its first argument, and the
                ' result is assigned straight back to the same field.
                BevelGear.DesiredGearRatio = regionalObj.Get_ValidLocalValue(BevelGear.DesiredGearRatio, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.DesiredGearRatio, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))
                ' The gear tooth count follows from the pinion count and the ratio. For example,
                ' 17 × 2.5 = 42.5, and CLng rounds halves to even, so a formatted 42.5 becomes 42.
                BevelGear.NumberOfTeethG = CLng(regionalObj.FormatNumber(BevelGear.NumberOfTeethP * BevelGear.DesiredGearRatio, ""))
                ' The second grid shows the gear tooth count, so it is rebuilt to pick up the new
                ' value.
                Call buildSElist2()
            Case 2
                ' ParseUnit reads the typed text as an angle in the document's units and returns
                ' the stored value. FormatUnit then turns it back into display text at the
                ' configured angle precision.
                BevelGear.PressureAngle = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    System.Convert.ToString(strvalue))
                SEList1.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    BevelGear.PressureAngle,
                    BevelGear.UOM.AnglePrecision),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 3
                BevelGear.SpiralAngle = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    System.Convert.ToString(strvalue))
                SEList1.SetItem(hItem, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    BevelGear.SpiralAngle,
                    BevelGear.UOM.AnglePrecision),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, stricon)

            Case 4
                BevelGear.ShaftAngle = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    System.Convert.ToString(strvalue))
                SEList1.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngle,
                    BevelGear.ShaftAngle,
                    BevelGear.UOM.AnglePrecision),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 5
                ' The module is parsed as a distance, so it follows the document's length units
                ' and LengthPrecision rather than being a plain number.
                BevelGear.Module_Renamed = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                    System.Convert.ToString(strvalue))
                SEList1.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                    BevelGear.Module_Renamed,
                    BevelGear.UOM.LengthPrecision),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 6
                ' Direction comes from the unit slot, not the value text, and no cell is
                ' rewritten. Val keeps only the leading numeric part, so "1 x" gives 1 and text
                ' with no leading digits gives 0.
                BevelGear.Direction = Val(strvalue_unit)

            Case 7
                BevelGear.ToothThicknessModificationCoefficient = regionalObj.Get_ValidLocalValue(BevelGear.ToothThicknessModificationCoefficient, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.ToothThicknessModificationCoefficient, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 8
                BevelGear.PrecisionSpecification = regionalObj.Get_ValidLocalValue(BevelGear.PrecisionSpecification, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.PrecisionSpecification, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 9
                ' The validated value is passed through FormatNumber before it is stored, so the
                ' field keeps the rounded form the cell shows.
                BevelGear.TotalUnitCorrection = regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(BevelGear.TotalUnitCorrection, System.Convert.ToString(strvalue), ""), "")
                SEList1.SetItem(hItem, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.TotalUnitCorrection, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, 9)
                ' The total correction feeds values shown in the second grid, hence the rebuild
                ' after the cell is rewritten.
                Call buildSElist2()

            Case 10
                BevelGear.ApplicationFactor = regionalObj.Get_ValidLocalValue(BevelGear.ApplicationFactor, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.ApplicationFactor, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 11
                BevelGear.Durability = regionalObj.Get_ValidLocalValue(BevelGear.Durability, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.Durability, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 12
                BevelGear.RoughnessFactorI = regionalObj.Get_ValidLocalValue(BevelGear.RoughnessFactorI, System.Convert.ToString(strvalue), "")
                SEList1.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.RoughnessFactorI, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

        End Select

        ' Selection mode is reset and the grid repainted after every edit, including cases that
        ' change no cell.
        SEList1.SingleRowSelection = True
        SEList1.Refresh()

        '    REMOVE THE FOLLOWING OBJECTS
        oDocSE = Nothing
        ' Clearing these references releases the COM wrappers early. The document itself stays
        ' open.
        hitemS = Nothing
        strvalue = Nothing
        strvalue_unit = Nothing
        stritem = Nothing
        stricon = Nothing

    End Sub
    ''' <summary>
    ''' Handles edits in the second grid, where column 1 holds pinion values and column 2 holds gear
    ''' values for the same row.
    ''' </summary>
    Private Sub CollectSEList2(ByVal hItem As Object, ByVal hColumn As Object)
        ' From here on, any failing statement is skipped and execution continues with the next
        ' one. If Solid Edge is not running, oDocSE stays Nothing and the unit-based cases leave
        ' their fields unchanged.
        On Error Resume Next
        '    OBJECT = SE APPLICATION

        Dim oletypeObjectSE As SolidEdge.Framework.Interop.Application
        Dim oDocSE As SolidEdge.Framework.Interop.SolidEdgeDocument
        oletypeObjectSE = GetObject(, "SolidEdge.Application")
        oDocSE = oletypeObjectSE.ActiveDocument

        '    INCLUDE THE FOLLOWING OBJECT VARIABLES
        Dim stritem As Object
        Dim strvalue As Object
        Dim stricon As Object
        Dim strvalue_unit As Object

        'Get the root head item
        Dim HeadPositon As Object
        HeadPositon = SEList2.GetRootHeadPosition

        ' Get the item's bitmaps and data and Caption.
        If CInt(hColumn) = 0 Then Exit Sub

        Dim hitemS As Object
        hitemS = hItem

        ' Unlike the first grid, the actual edited column is read, so a gear-side cell yields its
        ' own text.
        SEList2.GetItem(hitemS, CInt(hColumn), SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, stritem, Nothing, strvalue,
                        Nothing, stricon, Nothing, Nothing, Nothing,
                        Nothing, Nothing, strvalue_unit)

        'stricon defines which parameter is selected
        Select Case System.Convert.ToInt32(System.Convert.ToString(stricon))

            Case 1
                ' The new pinion count is read from the cell whatever column was edited and
                ' written to column 1.
                BevelGear.NumberOfTeethP = regionalObj.Get_ValidLocalValue(BevelGear.NumberOfTeethP, System.Convert.ToString(strvalue), "")
                SEList2.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.NumberOfTeethP, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))
                ' As in the first grid, the gear count is the pinion count times the desired
                ' ratio, shown in column 2 of the same row.
                BevelGear.NumberOfTeethG = CLng(regionalObj.FormatNumber(BevelGear.NumberOfTeethP * BevelGear.DesiredGearRatio, ""))
                SEList2.SetItem(hitemS, 2, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.NumberOfTeethG, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

                SEList2.Refresh()

            Case 2
                ' Only the pinion-side cell drives this row, and an edit in column 2 changes
                ' nothing.
                If CInt(hColumn) = 1 Then
                    ' When the input is rejected, the stored correction is kept, and the lines
                    ' below rewrite the cell with that previous value.
                    If regionalObj.Reject_LocalisedMinusInput(strvalue) = False Then
                        'Get Units as Value for Unit Correction P
                        BevelGear.UnitCorrectionP = regionalObj.FormatNumber(regionalObj.Convert_MinusToLocalisedNegativeNumber(regionalObj.Get_ValidLocalValue(BevelGear.UnitCorrectionP, strvalue, "")), "")
                    End If

                    ' The display text swaps the localised negative sign back to a minus before it
                    ' is shown in column 1.
                    SEList2.SetItem(hItem, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(BevelGear.UnitCorrectionP, ""))),
                                    0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, stricon)

                    ' The gear correction is always the pinion's negated, so they sum to zero. For
                    ' example, 0.3 on the pinion gives -0.3 on the gear.
                    BevelGear.UnitCorrectionG = -BevelGear.UnitCorrectionP
                    SEList2.SetItem(hItem, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(BevelGear.UnitCorrectionG, ""))),
                                    0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, stricon)
                End If

            Case 3
                ' Power is parsed and shown in the document's power units. No precision argument
                ' is passed, so FormatUnit uses its default.
                BevelGear.PowerP = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitPower,
                    System.Convert.ToString(strvalue))
                SEList2.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitPower,
                    BevelGear.PowerP),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 4
                ' The parsed angular velocity is converted to Double before it is stored.
                BevelGear.SpeedP = System.Convert.ToDouble(oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngularVelocity,
                    System.Convert.ToString(strvalue)))
                SEList2.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitAngularVelocity,
                    BevelGear.SpeedP),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 5
                ' Torque is parsed as a plain number, with SEList2_row5_unit passed as the unit to
                ' accept. The cell then shows the formatted number, a space and that unit, for
                ' example 120 followed by the stored unit text.
                BevelGear.TorqueP = regionalObj.Get_ValidLocalValue(BevelGear.TorqueP, System.Convert.ToString(strvalue), SEList2_row5_unit)
                SEList2.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.TorqueP, "")) & " " & SEList2_row5_unit,
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 6
                BevelGear.EffeciencyP = regionalObj.Get_ValidLocalValue(BevelGear.EffeciencyP, System.Convert.ToString(strvalue), "")
                SEList2.SetItem(hitemS, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(BevelGear.EffeciencyP, "")),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0), 0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 7
                BevelGear.FaceWidthP = oDocSE.UnitsOfMeasure.ParseUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                    System.Convert.ToString(strvalue))
                SEList2.SetItem(hitemS, 1, 5, 0, 0,
                                oDocSE.UnitsOfMeasure.FormatUnit(
                    SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                    BevelGear.FaceWidthP,
                    BevelGear.UOM.LengthPrecision),
                                0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))

            Case 8
                ' Mounting hole diameters are kept separately for pinion and gear. The edited
                ' column picks which field is parsed and which cell is rewritten.
                If CInt(hColumn) = 1 Then
                    BevelGear.MountingHoleDiameterP = oDocSE.UnitsOfMeasure.ParseUnit(
                        SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                        System.Convert.ToString(strvalue))
                    SEList2.SetItem(hitemS, 1, 5, 0, 0,
                                    oDocSE.UnitsOfMeasure.FormatUnit(
                        SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                        BevelGear.MountingHoleDiameterP,
                        BevelGear.UOM.LengthPrecision),
                                    0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                    0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))
                End If

                If CInt(hColumn) = 2 Then
                    BevelGear.MountingHoleDiameterG = oDocSE.UnitsOfMeasure.ParseUnit(
                        SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                        System.Convert.ToString(strvalue))
                    SEList2.SetItem(hitemS, 2, 5, 0, 0,
                                    oDocSE.UnitsOfMeasure.FormatUnit(
                        SolidEdgeConstants.UnitTypeConstants.igUnitDistance,
                        BevelGear.MountingHoleDiameterG,
                        BevelGear.UOM.LengthPrecision),
                                    0, 0, "", System.Convert.ToUInt32(0), System.Convert.ToUInt32(0),
                                    0, 0, System.Convert.ToInt32(System.Convert.ToString(stricon)))
                End If

        End Select

        ' Both grids end by restoring single-row selection and repainting, so rewritten cells
        ' become visible even when the row was not rebuilt.
        SEList2.SingleRowSelection = True
        SEList2.Refresh()

        'REMOVE THE FOLLOWING OBJECTS
        oDocSE = Nothing
        ' Unlike the first handler, the application reference is also cleared here.
        oletypeObjectSE = Nothing
        hitemS = Nothing
        strvalue = Nothing
        strvalue_unit = Nothing
        stritem = Nothing
        stricon = Nothing

    End Sub
End Class
End Namespace
