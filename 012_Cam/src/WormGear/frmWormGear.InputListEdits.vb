' Copies edits made in two Solid Edge list controls into the worm gear's input values and rewrites
' each edited cell with normalised text. A DataChanged event on either control disables btnCreate,
' passes the edited item and column to the matching collect method, then refreshes that control.
' Each collect method attaches to the running Solid Edge instance, reads the cell with GetItem,
' and uses the cell's item type to pick which WormGear property to set. Values with units go
' through the active document's UnitsOfMeasure parse and format calls, plain numbers go through
' regionalObj, and choice cells keep only the type description. Every method runs under On Error
' Resume Next, so a failing statement is skipped rather than raised.
Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Rows are identified by the item type that GetItem returns: types 1 to 8 fill the WormGear
    ''' input properties and types 9 and 10 fill the bearing distances. Any other type leaves
    ''' WormGear unchanged.
    ''' </summary>
    Private Sub CollectSElist1(ByVal hItem As Object, ByVal hColumn As Object)
        On Error Resume Next

        Dim varItemValue As Object
        Dim varDispValue As Object
        Dim varTypeDescrip As Object
        Dim lngType As Object
        ' GetObject with an empty path attaches to a Solid Edge instance that is already running.
        ' If none is running, the statements that use app or doc are skipped by the error handler.
        Dim app As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument = app.ActiveDocument

        ' GetItem fills varItemValue, varDispValue, lngType and varTypeDescrip by reference.
        ' varDispValue holds the cell's display text and lngType identifies the row.
        SEListCtrl1.GetItem(hItem, hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, varItemValue,
                       Nothing, varDispValue, Nothing, lngType, Nothing, Nothing,
                       Nothing, Nothing, Nothing, varTypeDescrip)

        Select Case CInt(CStr(lngType))
            Case 1
                ' If ParseUnit rejects the text, Resume Next skips this assignment, so PowerInput
                ' keeps its old value and the next line writes that old value back into the cell.
                ' Valid input is rewritten in the document's own format. Rows 2, 3, 9 and 10
                ' follow the same pattern with their own unit type codes.
                WormGear.PowerInput = CDbl(doc.UnitsOfMeasure.ParseUnit(48, CStr(varDispValue)))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(48, WormGear.PowerInput)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 2
                WormGear.SpeedInput = CDbl(doc.UnitsOfMeasure.ParseUnit(12, CStr(varDispValue)))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(12, WormGear.SpeedInput)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 3
                WormGear.TorqueInput = CDbl(doc.UnitsOfMeasure.ParseUnit(59, CStr(varDispValue)))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(59, WormGear.TorqueInput)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 4
                ' Passes the previous value and the typed text to Get_ValidLocalValue, then
                ' formats the result and normalises the minus sign. The property stores this text,
                ' not a parsed number.
                WormGear.EfficiencyInput = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(WormGear.EfficiencyInput), CStr(varDispValue), ""), ""))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(WormGear.EfficiencyInput), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 5
                ' Unlike row 4, the service factor only has its minus sign normalised, and the
                ' typed text is stored without formatting.
                WormGear.ServiceFactorInput = regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(varDispValue))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(WormGear.ServiceFactorInput), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 6
                ' Choice rows store the type description and write nothing back, so the cell is
                ' left as the control shows it.
                WormGear.RunningPeriodInput = CStr(varTypeDescrip)
            Case 7
                WormGear.AverageRunningTimeInput = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(WormGear.AverageRunningTimeInput), CStr(varDispValue), SEListControl1_row7_unit), ""))
                ' The stored value carries no unit. The suffix in SEListControl1_row7_unit is
                ' added after a space only for display, and row 8 does the same with its own
                ' suffix.
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(WormGear.AverageRunningTimeInput) & " " & SEListControl1_row7_unit, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 8
                WormGear.TotalRunningTimeInput = regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(regionalObj.Get_ValidLocalValue(CStr(WormGear.TotalRunningTimeInput), CStr(varDispValue), SEListControl1_row8_unit), ""))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(WormGear.TotalRunningTimeInput) & " " & SEListControl1_row8_unit, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))

            'Bearing
            Case 9
                WormGear.BearingSpan = CDbl(doc.UnitsOfMeasure.ParseUnit(1, CStr(varDispValue)))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(1, WormGear.BearingSpan)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 10
                WormGear.PitchPointDistanceFromSupport = CDbl(doc.UnitsOfMeasure.ParseUnit(1, CStr(varDispValue)))
                SEListCtrl1.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(1, WormGear.PitchPointDistanceFromSupport)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
        End Select

        varDispValue = Nothing
        varTypeDescrip = Nothing
        varItemValue = Nothing
        lngType = Nothing

        app = Nothing
        doc = Nothing

    End Sub
    ''' <summary>
    ''' Rows 1 and 5 are choices stored from the type description. Rows 2 and 3 depend on chkUser
    ''' and rebuild the lists, and rows 4 and 6 are unit values.
    ''' </summary>
    Private Sub CollectSElist2(ByVal hItem As Object, ByVal hColumn As Object)
        On Error Resume Next

        Dim varItemValue As Object
        Dim varDispValue As Object
        Dim varTypeDescrip As Object
        Dim lngType As Object
        Dim app As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument = app.ActiveDocument

        SEListCtrl2.GetItem(hItem, hColumn, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, varItemValue,
                       Nothing, varDispValue, Nothing, lngType, Nothing, Nothing,
                       Nothing, Nothing, Nothing, varTypeDescrip)

        Select Case CInt(CStr(lngType))
            Case 1
                WormGear.ToothFormOfWormInput = CStr(varTypeDescrip)
            Case 2
                ' When chkUser is checked, the typed text is stored as is and the cell is written
                ' with item type 0. Otherwise the value is taken by indexing varDispValue with
                ' varTypeDescrip, and the cell keeps the row's own type.
                If chkUser.Checked = True Then
                    WormGear.WormDiametralQuotientInput = CStr(varDispValue)
                    SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, WormGear.WormDiametralQuotientInput, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, 0)
                Else
                    WormGear.WormDiametralQuotientInput = CStr(varDispValue(varTypeDescrip))
                    SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, WormGear.WormDiametralQuotientInput, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
                End If
                ' Both lists are rebuilt on every change to this row, in either mode, and only
                ' after the new value has been stored.
                BuildSEList2()
                BuildSEList3(False)
            Case 3
                If chkUser.Checked = True Then
                    WormGear.TransmissionRatioInput = CStr(varDispValue)
                    SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, WormGear.TransmissionRatioInput, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, 0)
                Else
                    WormGear.TransmissionRatioInput = CStr(varDispValue(varTypeDescrip))
                    SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, WormGear.TransmissionRatioInput, Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
                End If
                BuildSEList2()
                BuildSEList3(False)
            Case 4
                ' Uses the same parse, store and reformat pattern as the first list, so text that
                ' fails to parse leaves the old value in the cell.
                WormGear.PressureAngleInput = CDbl(doc.UnitsOfMeasure.ParseUnit(2, CStr(varDispValue)))
                SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(2, WormGear.PressureAngleInput)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
            Case 5
                WormGear.LeadAngleDirectionInput = CStr(varTypeDescrip)
            Case 6
                WormGear.MountingHoleDiameterInput = CDbl(doc.UnitsOfMeasure.ParseUnit(1, CStr(varDispValue)))
                SEListCtrl2.SetItem(hItem, hColumn, 5, Nothing, Nothing, CStr(doc.UnitsOfMeasure.FormatUnit(1, WormGear.MountingHoleDiameterInput)), Nothing, Nothing, "", Nothing, Nothing, Nothing, 0, CInt(CStr(lngType)))
        End Select

        ' Clearing the locals drops this method's references to the variants and Solid Edge
        ' objects before it returns.
        varDispValue = Nothing
        varTypeDescrip = Nothing
        varItemValue = Nothing
        lngType = Nothing

        app = Nothing
        doc = Nothing

    End Sub

    Private Sub SEListCtrl1_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEListCtrl1.DataChanged
        On Error Resume Next
        ' Any edit disables btnCreate before the value is collected, whether or not the edit is
        ' accepted.
        btnCreate.Enabled = False
        CollectSElist1(e.hItem, e.hColumn)
        ' Redraws the control so the cell rewritten by SetItem is shown.
        SEListCtrl1.Refresh()
    End Sub
    Private Sub SEListCtrl2_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEListCtrl2.DataChanged
        On Error Resume Next
        ' Mirrors the first handler for the second list, so an edit there also disables btnCreate.
        btnCreate.Enabled = False
        CollectSElist2(e.hItem, e.hColumn)
        SEListCtrl2.Refresh()
    End Sub

End Class
End Namespace
