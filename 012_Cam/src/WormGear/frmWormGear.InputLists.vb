Imports System.Runtime
Imports PriteRa
Imports SeerModel
Imports SeerCommon

Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form


#Region "Generalized Widgets List Variables declaration and initialisations for Spanish language"
    ' in this mode, no language is implemented in the resx source file (vb.net designer or default language)
    ' variables must be initialised with an appropriate language 

#End Region


    ' This class is the Data Model associated to this form.

    '
    'Input List Populating Input Parameters declared in the VB form
    'Declaration of the Widgets SE list Construction Routine
    Private Sub BuildSEList1()
        Dim NewItem As Object
        Dim ItemIndex As Object
        Dim Attrib As Integer
        Dim ColType As Integer
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' With the path omitted, GetObject attaches to the running Solid Edge instance instead
            ' of starting a new one.
            objApp = GetObject(, "SolidEdge.Application")
            objDoc = objApp.ActiveDocument
            If Not IsNothing(objDoc) Then objDoc = objApp.ActiveDocument

            ' Columns and rows are both cleared first, so the list can be rebuilt on every call
            ' without duplicate entries.
            SEListCtrl1.DeleteAllColumns()

            'Insert columns
            'Insert Column Set One - Column Header "Input Parameters"
            ColType = 8
            Attrib = 8198
            SEListCtrl1.InsertColumn(0, SEListControl1_header1, Attrib, SEListControl1_Header1_width, 0, 0, 0, ColType, ItemIndex)

            'Insert Column Set Two - Column Header "Values"
            ColType = 0
            Attrib = 8198
            SEListCtrl1.InsertColumn(1, SEListControl1_header2, Attrib, SEListControl1_Header2_width, 0, 0, 0, ColType, ItemIndex)

            'Empty all rows before starting...
            SEListCtrl1.DeleteAllItems()

            ' FormatUnit shows values in the units of the active document. If there is no active
            ' document, the first member access throws and the Catch block handles it.
            With objDoc
                'Set List rows according to UG - part in PriteRa.ugpart
                If PowerInputRow = 0 Then
                    ' insert item, two parameters:1st-Row, 2nd-Column
                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 5
                    ' The last SetItem argument is a fixed number per parameter (1 to 10 here). It
                    ' stays the same when earlier rows are skipped, so it does not follow the row
                    ' position.
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(.UnitsOfMeasure.FormatUnit(48, WormGear.PowerInput, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 1)
                End If

                If SpeedInputRow = 0 Then
                    ' speed
                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 5
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(.UnitsOfMeasure.FormatUnit(12, WormGear.SpeedInput, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 2)
                End If

                If TorqueInputRow = 0 Then
                    ' torque
                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 5
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(.UnitsOfMeasure.FormatUnit(59, WormGear.TorqueInput, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 3)
                End If

                NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                Attrib = 5
                ' Efficiency has no unit, so it skips FormatUnit and goes through regionalObj
                ' instead.
                SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(WormGear.EfficiencyInput), 0, 0, "", 0, 0, 0, 0, 4)

                'service factor
                NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                Attrib = 13
                SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(WormGear.ServiceFactorInput), 0, 0, "", 0, 0, 0, 0, 5)

                ' The running period, average running time and total running time rows are shown
                ' or hidden together, depending on StdChoosen.
                If Not StdChoosen = 1 Then
                    Dim i As Integer
                    ' RunningPeriodInput is passed as the selected position in
                    ' ArrayRunningPeriodInput, so it has to be a valid position in that array.
                    i = WormGear.RunningPeriodInput
                    ' combo list
                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 6149
                    ' Combo cells pass the choice array as the value and i as the selected entry,
                    ' instead of a formatted string.
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 0, 0, ArrayRunningPeriodInput, 0, 0, "", 0, 0, 2, i, 6)

                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 5
                    ' The unit label is appended as text after a space, so a value of 8 shows as
                    ' "8" followed by a space and SEListControl1_row7_unit.
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(WormGear.AverageRunningTimeInput) & " " & SEListControl1_row7_unit, 0, 0, "", 0, 0, 0, 0, 7)

                    NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    Attrib = 5
                    SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(WormGear.TotalRunningTimeInput) & " " & SEListControl1_row8_unit, 0, 0, "", 0, 0, 0, 0, 8)
                End If
                'bearing span
                NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row9, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                Attrib = 5
                SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(.UnitsOfMeasure.FormatUnit(1, WormGear.BearingSpan, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 9)

                'assembly pitch point distance from support
                NewItem = SEListCtrl1.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl1_row10, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                Attrib = 5
                SEListCtrl1.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(.UnitsOfMeasure.FormatUnit(1, WormGear.PitchPointDistanceFromSupport, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 10)
            End With

        Catch ex As Exception
            ' When DisplayAlerts is off, the error is dropped without any message and the list
            ' keeps the rows added before the failure.
            If objApp Is Nothing OrElse objApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' This runs even after an error, so a partly filled list still gets fitted columns,
            ' single row selection and the dirty cell font.
            SEListCtrl1.BestFitAllColumns()
            SEListCtrl1.SingleRowSelection = True

            'You are about having 4 different font types and you used your own palette and color for your font type.
            'all has been done by setting attributes/properties in the resource SEListControl1_en.resources / SEListControl1.resx (order leads to the resources translation)
            SEListCtrl1.SetDirtyCellFontType(1) ' This line is mandatory, else dirty cells will be only bold

            ' Releasing the references here keeps the Solid Edge objects from being held by this
            ' form after the list is built.
            objApp = Nothing : objDoc = Nothing
            NewItem = Nothing : ItemIndex = Nothing
        End Try

    End Sub
    'Input List Populating Input Parameters declared in the VB form
    'Declaration of the Widgets SE list Construction Routine
    Private Sub BuildSEList2()
        Dim NewItem As Object
        Dim ItemIndex As Object
        Dim Attrib As Integer
        Dim ColType As Integer
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            objApp = GetObject(, "SolidEdge.Application")
            objDoc = objApp.ActiveDocument
            If Not IsNothing(objDoc) Then objDoc = objApp.ActiveDocument

            SEListCtrl2.DeleteAllColumns()
            'Insert columns
            'Insert Column Set One - Column Header "Input Parameters"
            ColType = 8
            Attrib = 8198
            SEListCtrl2.InsertColumn(0, SEListControl2_header1, Attrib, SEListControl2_Header1_width, 0, 0, 0, ColType, ItemIndex)

            'Insert Column Set Two - Column Header "Values"
            ColType = 0
            Attrib = 8198
            SEListCtrl2.InsertColumn(1, SEListControl2_header2, Attrib, SEListControl2_Header2_width, 0, 0, 0, ColType, ItemIndex)

            'Empty all rows before starting...
            SEListCtrl2.DeleteAllItems()

            'Set List rows according to UG - part in PriteRa.ugpart

            'tooth form of worm
            Dim i As Integer
            i = WormGear.ToothFormOfWormInput
            ' combo list
            NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Attrib = 6149
            ' ToothFormOfWormInput is used as the selected position in ArrayToothFormOfWorm.
            SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, ArrayToothFormOfWorm, 0, 0, "", 0, 0, 2, i, 1)

            If WormDiametralQuotientRow = 0 Then
                ' worm diametral quotient 
                NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' When chkUser is checked, the raw model value goes into a plain edit cell.
                ' Otherwise the cell becomes a combo limited to the standard values.
                If chkUser.Checked = True Then
                    Attrib = 5
                    SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, WormGear.WormDiametralQuotientInput, 0, 0, "", 0, 0, 0, 0, 2)
                Else
                    Attrib = 6149
                    ' combo list
                    i = Fill_WormDiametralQuotient(WormGear.WormDiametralQuotientInput)
                    ' The model value is overwritten with the list entry at index i, so while
                    ' chkUser is unchecked, building the list snaps WormDiametralQuotientInput to
                    ' one of the standard choices. A value not in ArrayWormDiametralQuotient does
                    ' not survive a rebuild.
                    WormGear.WormDiametralQuotientInput = ArrayWormDiametralQuotient(i)
                    SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, ArrayWormDiametralQuotient, 0, 0, "", 0, 0, 2, i, 2)
                End If
            End If

            If TransmissionRatioRow = 0 Then
                ' transmission ratio
                NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                If chkUser.Checked = True Then
                    Attrib = 5
                    SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, WormGear.TransmissionRatioInput, 0, 0, "", 0, 0, 0, 0, 3)
                Else
                    Attrib = 6149
                    ' combo list
                    i = Fill_TransmissionRatio(WormGear.TransmissionRatioInput)
                    ' TransmissionRatioInput is snapped to the chosen entry of
                    ' ArrayTransmissionRatio in the same way, so building the list changes the
                    ' model.
                    WormGear.TransmissionRatioInput = ArrayTransmissionRatio(i)
                    SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, ArrayTransmissionRatio, 0, 0, "", 0, 0, 2, i, 3)
                End If
            End If

            'pressure angle
            NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Attrib = 5
            ' This list has no With block, so objDoc is referenced directly. A missing document
            ' fails here and is handled by the Catch block.
            SEListCtrl2.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(objDoc.UnitsOfMeasure.FormatUnit(2, WormGear.PressureAngleInput, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 4)

            'lead angle direction
            i = WormGear.LeadAngleDirectionInput
            ' combo list
            NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Attrib = 6149
            SEListCtrl2.SetItem(NewItem, 1, Attrib, 0, 0, ArrayLeadAngleDirection, 0, 0, "", 0, 0, 2, i, 5)

            'mounting hole diameter
            NewItem = SEListCtrl2.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.constSELVInsertAfterDefault, 1, SEListControl2_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            Attrib = 5
            ' The mounting hole diameter uses the same unit type as the spans in the first list.
            SEListCtrl2.SetItem(NewItem, 1, Attrib, 8, 0, Convert.ToString(objDoc.UnitsOfMeasure.FormatUnit(1, WormGear.MountingHoleDiameterInput, System.Reflection.Missing.Value)), 0, 0, "", 0, 0, 0, 0, 6)

        Catch ex As Exception
            If objApp Is Nothing OrElse objApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            SEListCtrl2.BestFitAllColumns()
            SEListCtrl2.SingleRowSelection = True

            'You are about having 4 different font types and you used your own palette and color for your font type.
            'all has been done by setting attributes/properties in the resource SEListControl1_en.resources / SEListControl1.resx (order leads to the resources translation)
            SEListCtrl2.SetDirtyCellFontType(1) ' This line is mandatory, else dirty cells will be only bold

            objApp = Nothing : objDoc = Nothing
            NewItem = Nothing : ItemIndex = Nothing
        End Try

    End Sub



End Class
End Namespace
