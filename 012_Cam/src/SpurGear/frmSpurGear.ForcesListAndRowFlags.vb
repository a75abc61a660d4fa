' The form fills a two-column Solid Edge list control with the computed gear loads and
' circumferential velocity, with each value formatted through the active document's unit settings.
' It also turns the gear guide's choices into row flags that decide which rows appear.
' buildSEForces reads ContactStressFlag, which LetAddRowValues sets, so the flags should be set
' before the forces list is built.
#Region "Imports"
Imports LimitState = SEERCommon.LimitState
Imports System.Runtime.InteropServices
Imports SpurGear.frmSpurGear
Imports SpurGear.Utility
Imports SEERCommon


#End Region

Namespace SpurGear
Partial Friend Class frmSpurGear
	Inherits System.Windows.Forms.Form

#Region "GlobalVariable"

#End Region

	''' <summary>
	''' Rebuilds the forces list on each call. It attaches to a running Solid Edge through
	''' GetObject; if none is running, the call throws while objApp is still Nothing, so the Catch
	''' shows no message.
	''' </summary>
	Private Sub buildSEForces()
		Dim SElistControlTag As Object
		Dim columnFormat As Integer

		Dim WidthValues As Object = Nothing

		Dim objApp As SolidEdge.Framework.Interop.Application = Nothing
		Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

		Try
			objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
			objDoc = CType(objApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

			' Deleting all columns and items first keeps repeated calls from adding duplicate
			' columns or rows.
			Call SELForces.DeleteAllColumns()
			columnFormat = 8
			'insert two columns in the list control
			Call SELForces.InsertColumn(0, SELForces_header1, 8198, SELForcesHeader1width, 0, 0, 0, columnFormat, WidthValues)
			columnFormat = 8
			Call SELForces.InsertColumn(1, SELForces_header2, 8198, SELForcesHeader2width, 0, 0, 0, columnFormat, WidthValues)

			Call SELForces.DeleteAllItems()

			'Tangential Load
			SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			' Writes the value into column 1 of the row just inserted. FormatUnit turns the stored
			' number, as unit type 26, into display text in the document's units. The last
			' argument is different for each row.
			Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, CObj(objDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.TangentialForce)), 0, 0, "", 0, 0, 0, 0, 1)

			'Radial Load
			SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, CObj(objDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.RadialForce)), 0, 0, "", 0, 0, 0, 0, 2)

			'Normal Load
			SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, objDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.NormalForce), 0, 0, "", 0, 0, 0, 0, 4)

			'Circumferential velocity
			SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
			' Velocity is formatted as unit type 37 rather than the force type 26 used by the rows
			' above.
			Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, Convert.ToString(objDoc.UnitsOfMeasure.FormatUnit(37, SpurGear.CircumferentialVelocity)), 0, 0, "", 0, 0, 0, 0, 5)

			' The resonance row is added only when ContactStressFlag is zero, stdChoosen is not 1
			' and ResonanceSpeed is nonzero; its value is formatted as unit type 12.
			If ContactStressFlag = 0 AndAlso stdChoosen <> 1 AndAlso SpurGear.ResonanceSpeed <> 0.0 Then
				SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, Convert.ToString(objDoc.UnitsOfMeasure.FormatUnit(12, SpurGear.ResonanceSpeed)), 0, 0, "", 0, 0, 0, 0, CInt(6))
			End If

			' The axial row is added only when AxialForce is nonzero. It is inserted after the
			' velocity and resonance rows even though it carries the number 3.
			If SpurGear.AxialForce <> 0 Then
				SElistControlTag = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
				Call SELForces.SetItem(SElistControlTag, 1, 13, 8, 0, objDoc.UnitsOfMeasure.FormatUnit(26, SpurGear.AxialForce), 0, 0, "", 0, 0, 0, 0, 3)
			End If
		Catch ex As Exception
			' The message appears only once: InfinityResultPresent is set to True, so later
			' failures stay silent until it is cleared. It also needs Solid Edge to be showing
			' alerts.
			If objApp IsNot Nothing AndAlso objApp.DisplayAlerts AndAlso Not InfinityResultPresent Then
				Call MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
				InfinityResultPresent = True
			End If
		Finally
			' Finally runs even after an error, so column fitting, single-row selection and the
			' dirty-cell font apply to whatever rows were inserted before the failure.
			Call SELForces.BestFitAllColumns()
			SELForces.SingleRowSelection = True
			Call SELForces.SetDirtyCellFontType(1)
			objApp = Nothing
			objDoc = Nothing
			SElistControlTag = Nothing
			WidthValues = Nothing
		End Try
	End Sub

    ''' <summary>
    ''' Maps each guide option to AddRow or DoNotAddRow for its rows. A guide value that matches
    ''' none of the listed cases leaves the earlier flag unchanged.
    ''' </summary>
    Public Sub LetAddRowValues()
        Try
            ' For the Teeth and CenterDistance choices, the row named by the choice is dropped and
            ' the other geometric rows are kept.
            If SpurGear.Guide.OutGeometricParameter = 0 Then
                NumOfTeethFlag = AddRowAsPerGuide.DoNotAddRow
                NumOfModuleFlag = AddRowAsPerGuide.DoNotAddRow
                CenterDistanceFlag = AddRowAsPerGuide.AddRow
            ElseIf SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.Teeth Then
                NumOfTeethFlag = AddRowAsPerGuide.DoNotAddRow
                NumOfModuleFlag = AddRowAsPerGuide.AddRow
                CenterDistanceFlag = AddRowAsPerGuide.AddRow
            ElseIf SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.CenterDistance Then
                NumOfTeethFlag = AddRowAsPerGuide.AddRow
                NumOfModuleFlag = AddRowAsPerGuide.AddRow
                CenterDistanceFlag = AddRowAsPerGuide.DoNotAddRow
            End If

            ' A single strength setting shows or hides all six strength-related rows together.
            If SpurGear.Guide.StrengthCalculation = 0 Then
                ContactStressFlag = AddRowAsPerGuide.DoNotAddRow
                GearAccuracyFlag = AddRowAsPerGuide.DoNotAddRow
                ApplicationFactorFlag = AddRowAsPerGuide.DoNotAddRow
                PinionMountConstantFlag = AddRowAsPerGuide.DoNotAddRow
                DurabilityFlag = AddRowAsPerGuide.DoNotAddRow
                ToothRootFactor = AddRowAsPerGuide.DoNotAddRow
            Else
                ContactStressFlag = AddRowAsPerGuide.AddRow
                GearAccuracyFlag = AddRowAsPerGuide.AddRow
                ApplicationFactorFlag = AddRowAsPerGuide.AddRow
                PinionMountConstantFlag = AddRowAsPerGuide.AddRow
                DurabilityFlag = AddRowAsPerGuide.AddRow
                ToothRootFactor = AddRowAsPerGuide.AddRow
            End If
            ' Set unconditionally here, but the internal-gear check below can clear it again, so
            ' that check must stay after this line.
            HelixAngleFlag = AddRowAsPerGuide.AddRow
            ' For FindPower and FindSpeed, the row of the quantity being found is dropped. When
            ' the value is zero, torque is dropped instead.
            If SpurGear.Guide.LoadCalculation = 0 Then
                PowerFlag = AddRowAsPerGuide.AddRow
                SpeedFlag = AddRowAsPerGuide.AddRow
                TorqueFlag = AddRowAsPerGuide.DoNotAddRow
            ElseIf SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindPower Then
                PowerFlag = AddRowAsPerGuide.DoNotAddRow
                SpeedFlag = AddRowAsPerGuide.AddRow
                TorqueFlag = AddRowAsPerGuide.AddRow
            ElseIf SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindSpeed Then
                PowerFlag = AddRowAsPerGuide.AddRow
                SpeedFlag = AddRowAsPerGuide.DoNotAddRow
                TorqueFlag = AddRowAsPerGuide.AddRow
            End If
            If SpurGear.Guide.FaceWidthValues = 0 Then
                FaceWidthFlag = AddRowAsPerGuide.AddRow
            ElseIf SpurGear.Guide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.Designed Then
                FaceWidthFlag = AddRowAsPerGuide.DoNotAddRow
            End If

            ' The material button is enabled only when the second strength setting is zero.
            If SpurGear.Guide.StrengthCalculation2 = 0 Then
                btnMaterial.Enabled = True
            Else
                btnMaterial.Enabled = False
            End If

            If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.InternalGear Then
                HelixAngleFlag = AddRowAsPerGuide.DoNotAddRow
                HelixAngleDirectionFlag = AddRowAsPerGuide.DoNotAddRow
            Else
                HelixAngleDirectionFlag = AddRowAsPerGuide.AddRow
            End If

            ' Choosing No adds this row, and any other value hides it.
            If SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No Then
                AdvancedCalculationsFlag = AddRowAsPerGuide.AddRow
            Else
                AdvancedCalculationsFlag = AddRowAsPerGuide.DoNotAddRow
            End If
        Catch ex As Exception
            ' Unlike buildSEForces, this message is shown on every failure, with no one-time
            ' guard.
            Call MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

End Class
End Namespace
