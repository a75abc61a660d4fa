' Handles two dialog buttons on the rack gear form and rebuilds its gearing parameter list. The
' options handler copies the settings held in RackGear.Guide onto the radio buttons and check box
' of a guide dialog and shows it modally. On OK it writes the choices back and rebuilds each
' result list in a fixed order. The material handler fills a material dialog with stress values
' and the material list, and on OK stores the parsed values and the selected indices.
' BuildSELGearingParameters clears and refills a two-column list from the RackGear inputs,
' formatting lengths and angles through the active Solid Edge document's units.
Option Strict Off
Option Explicit On

Imports SELISTCTRLXLib
Imports SEERCommon
Imports SEERModel
Imports PriteRa

Namespace RackGear
Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    'private variables for RackGear

    'variables for width of header column

    'variables for header

    'variables for row items

    Private Sub btnOptions_Click(sender As Object, e As EventArgs) Handles btnOptions.Click

        ' The wait cursor is set before the dialog is built, and it is reset both after ShowDialog
        ' returns and in the Catch, so a failure does not leave it showing.
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim f As New frmRackGearGuide

            'For Radio Button - Rack Span Calculation 
            If RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindNoOfTeethOnRack Then
                f.radioRackSpanCalculation1.Select()
            ElseIf RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindAngularRackTravel Then
                f.radioRackSpanCalculation2.Select()
            ElseIf RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindLinearRackTravel Then
                f.radioRackSpanCalculation3.Select()
            End If

            'For Radio Button - Type of Rack  
            If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.RectangularRack Then
                f.radioTypeOfRack1.Select()
            ElseIf RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackExternal Then
                f.radioTypeOfRack2.Select()
            ElseIf RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal Then
                f.radioTypeOfRack3.Select()
            End If

            ' In edit mode the rack type group is disabled, but its radio still shows the stored
            ' type, and that type is read back unchanged on OK.
            If EditFlag Then
                f.groupTypeOfRack.Enabled = False
            Else
                f.groupTypeOfRack.Enabled = True
            End If

            'For Radio Button - Unit correction
            If RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.Standard Then
                f.radioUnitCorrection1.Select()
            ElseIf RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.User Then
                f.radioUnitCorrection2.Select()
            End If

            'For Radio Button - Face Width
            If RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.Standard Then
                f.radioFaceWidth1.Select()
            ElseIf RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.User Then
                f.radioFaceWidth2.Select()
            End If

            'For Radio Button - Output geometrical parameters
            If RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindCenterDistance Then
                f.radioOutputGeometricalParameters1.Select()
            ElseIf RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindNoOfTeeth Then
                f.radioOutputGeometricalParameters2.Select()
            End If

            'For Check Box - Assembly Relation
            If RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Yes Then
                f.chkAssemblyRelation.Checked = True
            ElseIf RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.No Then
                f.chkAssemblyRelation.Checked = False
            End If

            ' In edit mode the box is disabled whatever its state; outside edit mode a Locked
            ' relation shows as unchecked and disabled.
            If EditFlag Then
                f.chkAssemblyRelation.Enabled = False
            Else
                If RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Locked Then
                    f.chkAssemblyRelation.Checked = False
                    f.chkAssemblyRelation.Enabled = False
                End If
            End If

            ' ShowDialog blocks until the dialog closes; only an OK result applies the dialog's
            ' choices, and any other result discards them.
            f.ShowDialog()
            Me.Cursor = Cursors.Default
            If f.DialogResult = Windows.Forms.DialogResult.OK Then

                If f.radioTypeOfRack1.Checked Then
                    RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.RectangularRack
                ElseIf f.radioTypeOfRack2.Checked Then
                    RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackExternal
                ElseIf f.radioTypeOfRack3.Checked Then
                    RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal
                End If

                If f.radioRackSpanCalculation1.Checked Then
                    RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindNoOfTeethOnRack
                ElseIf f.radioRackSpanCalculation2.Checked Then
                    RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindAngularRackTravel
                ElseIf f.radioRackSpanCalculation3.Checked Then
                    RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindLinearRackTravel
                End If

                If f.radioUnitCorrection1.Checked Then
                    RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.Standard
                ElseIf f.radioUnitCorrection2.Checked Then
                    RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.User
                End If

                If f.radioFaceWidth1.Checked Then
                    RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.Standard
                ElseIf f.radioFaceWidth2.Checked Then
                    RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.User
                End If

                If f.radioOutputGeometricalParameters1.Checked Then
                    RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindCenterDistance
                ElseIf f.radioOutputGeometricalParameters2.Checked Then
                    RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindNoOfTeeth
                End If
                ' Locked is tested first so that its unchecked, disabled box does not turn it into
                ' No.
                If RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Locked Then
                    ' Locked is kept as it is; its checkbox is always disabled.
                ElseIf f.chkAssemblyRelation.Checked Then
                    RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Yes
                ElseIf (Not f.chkAssemblyRelation.Checked) Then
                    RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.No
                End If

                ' Outside edit mode, a box that comes back disabled forces Locked and overrides
                ' the Yes or No just set. For example, with EditFlag False and the box disabled,
                ' the relation becomes Locked. In edit mode this step is skipped, so the Yes or No
                ' from the box's checked state stands.
                If (Not f.chkAssemblyRelation.Enabled And (Not EditFlag)) Then
                    RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Locked
                End If

                Refresh()

                ' Any accepted change disables btnCreate, and the material handler does the same.
                btnCreate.Enabled = False

                ' The lists are rebuilt only after the guide values above are stored, so each
                ' builder, including BuildSELGearingParameters, reads the new settings.
                LetAddRowValues()
                BuildSELGearingParameters()
                BuildSELCalculationParameters()
                buildSELGeneralResults()
                buildSELCalculatedLoadParameters()
                buildSELBasicdimensions()

                Refresh()

            End If

        Catch
            ' Any exception while building, showing or applying the dialog ends here. Guide values
            ' written before the failure stay changed.
            Me.Cursor = Cursors.Default
            MsgBox(errGeneric, MsgBoxStyle.Information, Text)
        End Try

    End Sub

    Private Sub btnMaterial_Click(sender As Object, e As EventArgs) Handles btnMaterial.Click
        Dim f As New frmRackGearMaterial
        Dim f_materialcount As Short

        f.txtBendingStress1.Text = CStr(regionalObj.FormatNumber(RackGear.BendingStress1, ""))
        f.txtContactStress1.Text = CStr(regionalObj.FormatNumber(RackGear.ContactStress1, ""))

        f.txtBendingStress2.Text = CStr(regionalObj.FormatNumber(RackGear.BendingStress2, ""))
        f.txtContactStress2.Text = CStr(regionalObj.FormatNumber(RackGear.ContactStress2, ""))

        f.comboSelectMaterial.Items.Clear()
        f.comboSelectMaterial2.Items.Clear()

        ' Both combo boxes get the ArrayMaterial entries in the same order, so one index means the
        ' same material in either box and in mat1ID and mat2ID. The Short counter limits the loop
        ' to 32767 entries.
        For f_materialcount = 0 To UBound(ArrayMaterial)
            f.comboSelectMaterial.Items.Add(ArrayMaterial(f_materialcount))
            f.comboSelectMaterial2.Items.Add(ArrayMaterial(f_materialcount))
        Next

        ' Both moduli are reset to 206000 on every open, whatever material is chosen. The number
        ' passes through FormatNumber and then CDbl.
        modOfElasticityP = CDbl(CStr(regionalObj.FormatNumber(206000, "")))
        modOfElasticityG = CDbl(CStr(regionalObj.FormatNumber(206000, "")))

        ' The stored indices are used as positions in ArrayMaterial, because both lists were
        ' filled from it in order.
        f.comboSelectMaterial.SelectedIndex = mat1ID
        f.comboSelectMaterial2.SelectedIndex = mat2ID

        If f.ShowDialog() = System.Windows.Forms.DialogResult.OK Then

            Dim bending1, bending2, contact1, contact2 As Double
            ' The text is parsed with the current culture, before anything is stored. Text that
            ' isn't a number shows a message and keeps the previous values.
            Try
                bending1 = Convert.ToDouble(f.txtBendingStress1.Text)
                bending2 = Convert.ToDouble(f.txtBendingStress2.Text)
                contact1 = Convert.ToDouble(f.txtContactStress1.Text)
                contact2 = Convert.ToDouble(f.txtContactStress2.Text)
            Catch
                MsgBox(errGeneric, MsgBoxStyle.Information, Text)
                Exit Sub
            End Try

            btnCreate.Enabled = False
            ' SelectedIndex is -1 when nothing is selected, and that value is stored as it is.
            mat1ID = f.comboSelectMaterial.SelectedIndex
            mat2ID = f.comboSelectMaterial2.SelectedIndex

            RackGear.BendingStress1 = bending1
            RackGear.BendingStress2 = bending2

            RackGear.ContactStress1 = contact1
            RackGear.ContactStress2 = contact2

        End If

        f = Nothing

    End Sub

    Private Sub BuildSELGearingParameters()

        Dim ItemIndex As Object
        Dim ColIndex As Integer
        Dim CellName As Object = Nothing
        Dim SEApp As SolidEdge.Framework.Interop.Application = Nothing
        Dim SEDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' GetObject with no path attaches to a running Solid Edge instance. If none is running
            ' it throws, and the Catch shows errGeneric because SEApp is still Nothing.
            SEApp = GetObject(, "SolidEdge.Application")

            SEDocument = SEApp.ActiveDocument

            '--- Delete all columns in ListCtrl
            SELGearingParameters.DeleteAllColumns()

            ColIndex = 8

            '--- Insert column to listview
            SELGearingParameters.InsertColumn(0, SELGearingParameters_header1, 8198, CInt(SELGearingParametersHeader1width), 0, 0, 0, ColIndex, CellName)
            ColIndex = 0

            '--- Insert column to listview
            SELGearingParameters.InsertColumn(1, SELGearingParameters_header2, 8198, CInt(SELGearingParametersHeader2width), 0, 0, 0, ColIndex, CellName)

            ' Items are cleared so each call rebuilds the list from scratch. Every row uses the
            ' same insert-after value, so rows appear in code order.
            SELGearingParameters.DeleteAllItems()

            ' The desired gear ratio row appears only when its flag is NotDefine; otherwise it is
            ' left out.
            If DesiredGearRatioFlag_Inp = DesiredGearRatio.NotDefine Then
                ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' The last SetItem argument runs from 1 to 7, one number per parameter, and is
                ' fixed even when rows are skipped. For example, with neither flag NotDefine, the
                ' five rows carry 2, 3, 5, 6 and 7.
                SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(RackGear.DesiredGearRatioInp, "")), 0, 0, "", 0, 0, 0, 0, 1)
            End If

            ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Pressure angle is formatted by the document's UnitsOfMeasure with unit type 2 and
            ' angle precision, and module and center distance with type 1 and length precision.
            ' The other values go through regionalObj as plain numbers.
            SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, SEDocument.UnitsOfMeasure.FormatUnit(2, RackGear.PressureAngleInp, RackGear.UOM.AnglePrecision), 0, 0, "", 0, 0, 0, 0, 2)


            ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, SEDocument.UnitsOfMeasure.FormatUnit(1, RackGear.ModuleInp, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 3)

            If DesiredCenterDistFlag_Inp = DesiredCenterDist.NotDefine Then
                ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, SEDocument.UnitsOfMeasure.FormatUnit(1, RackGear.DesiredCenterDistanceInp, RackGear.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
            End If

            ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELGearingParameters.SetItem(ItemIndex, 1, 13, 8, 0, CStr(regionalObj.FormatNumber(RackGear.ApplicationFactorInp, "")), 0, 0, "", 0, 0, 0, 0, 5)

            ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(RackGear.GearAccuracyInp, "")), 0, 0, "", 0, 0, 0, 0, 6)

            ItemIndex = SELGearingParameters.InsertItem(0, CType(-65534, SELVInsertAfter), 1, SELGearingParameters_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            SELGearingParameters.SetItem(ItemIndex, 1, 5, 0, 0, CStr(regionalObj.FormatNumber(RackGear.EfficiencyInp, "")), 0, 0, "", 0, 0, 0, 0, 7)

        Catch ex As Exception
            ' The message appears only if Solid Edge could not be reached or its DisplayAlerts is
            ' True; otherwise the exception passes silently.
            If SEApp Is Nothing OrElse SEApp.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If

        Finally
            ' Finally runs on success and on failure, so the list is fitted and set to single-row
            ' selection even when only some rows were built.
            SELGearingParameters.BestFitAllColumns()
            SELGearingParameters.SetDirtyCellFontType(1)
            SELGearingParameters.SingleRowSelection = True
            SEApp = Nothing
            SEDocument = Nothing
            ItemIndex = Nothing
            CellName = Nothing
        End Try

    End Sub
End Class
End Namespace
