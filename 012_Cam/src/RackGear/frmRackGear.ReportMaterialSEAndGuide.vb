' Builds two report subsections for the rack gear form: material values read from a running Solid
' Edge document, and the choices held in RackGear.Guide. Both methods share one array protocol.
' Each fills the last subsection slot and then grows lSubSection by one. Each writes rows from
' lRowsStartIndex, growing lRows by one per row, and returns the last written index in
' lRowsLastIndex. When the start equals UBound(lRows), a spare slot is left after the rows, and
' lRowsLastIndex + 1 is that spare slot again. In edit mode the material method opens the part
' behind the selected assembly occurrence and reactivates the assembly afterwards.
Imports SEERCommon.SEERReportClass
Imports SEERModel
Imports SolidEdgeFramework = SolidEdge.Framework.Interop
Imports SolidEdgeAssembly = SolidEdge.Assembly.Interop
Imports SolidEdgePart = SolidEdge.Part.Interop

Namespace RackGear
Partial Friend Class frmRackGear
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' Adds a material subsection and thirteen rows taken from the active Solid Edge document: four
	''' values copied as stored and nine formatted through its UnitsOfMeasure. It returns without
	''' touching either array or lRowsLastIndex if the active document is an assembly or the first
	''' value of the property set is empty.
	''' </summary>
	Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
		'---------------------------------------------------------------------------------
		'Show the Material Properties For Solid Edge
		'---------------------------------------------------------------------------------
		Dim iCount As Integer
		Dim bCount As Integer
		Dim doc As SolidEdgeFramework.Application
		Dim SEdoc As SolidEdgeFramework.SolidEdgeDocument
		Dim SEProperties As SolidEdgeFramework.Properties
		Dim SEUnits As SolidEdgeFramework.UnitsOfMeasure
		Dim AssemblyDoc As SolidEdgeAssembly.AssemblyDocument = Nothing
		Dim PartDoc As SolidEdgePart.PartDocument = Nothing
		Dim formerPartName As String

		Try

			' Attaches to a Solid Edge instance that is already running. If none is running, the
			' exception is passed on to the caller and nothing is added.
			doc = GetObject(, "SolidEdge.Application")
			' In edit mode, the first item of the active assembly's select set gives the file of
			' the occurrence whose part is opened. If that item is not an Occurrence, the cast
			' fails and the error reaches the caller.
			If EditFlag = True Then
				AssemblyDoc = doc.ActiveDocument
				formerPartName = CType(AssemblyDoc.SelectSet.Item(1), SolidEdgeAssembly.Occurrence).OccurrenceFileName
				PartDoc = doc.Documents.Open(formerPartName)
			End If
			' This is read after the open, so in edit mode it refers to whatever document is
			' active at that point; the type check below decides whether reading goes on.
			SEdoc = doc.ActiveDocument
			' Exits while an assembly is active, so no subsection or row is added and
			' lRowsLastIndex keeps the caller's value.
			If doc.ActiveDocumentType = SolidEdgeFramework.DocumentTypeConstants.igAssemblyDocument Then Exit Sub
            '---
            SEUnits = SEdoc.UnitsOfMeasure
            ' Every row below reads this property set by position (items 1 to 12), so the row
            ' names and values depend on that item order.
            SEProperties = SEdoc.Properties.Item(7)
            ' An empty first value is treated as no material data. In edit mode, the opened part
            ' is closed without saving and the assembly is activated again before returning.
            If SEProperties.Item(1).Value = "" Then
                If EditFlag = True Then
                    PartDoc.Close(False)
                    AssemblyDoc.Activate()
                End If
                PartDoc = Nothing
                AssemblyDoc = Nothing
                SEdoc = Nothing
                doc = Nothing
                Exit Sub
            End If


            'Add a new subsection
            bCount = UBound(lSubSection)
            ' Fills the spare last subsection slot, then grows the array so a new spare slot
            ' follows. bCount keeps pointing at the filled entry, and the rows below copy their
            ' type from it.
            lSubSection(bCount).SubSectionHeading = ""
            lSubSection(bCount).SubSectionType = SubSection.MaterialSE
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)


            'Add a new row
            iCount = lRowsStartIndex
            ' The decrement and increment cancel out, leaving iCount on lRowsStartIndex as the
            ' first row slot.
            iCount = iCount - 1
            iCount = iCount + 1
            ' Each row carries the subsection type so the report can group it under this
            ' subsection. Writing at iCount needs iCount <= UBound(lRows); this holds whenever the
            ' start is within bounds, since each row grows the array by one.
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(1).Name
            lRows(iCount).RowValue = SEProperties.Item(1).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(2).Name
            lRows(iCount).RowValue = SEProperties.Item(2).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(3).Name
            lRows(iCount).RowValue = SEProperties.Item(3).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(4).Name
            lRows(iCount).RowValue = SEProperties.Item(4).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = DensityCaption
            ' Density comes from a document variable rather than the property set and sits between
            ' items 4 and 5. Its value is converted to Double for FormatUnit, and the result is
            ' converted back to String.
            lRows(iCount).RowValue = Convert.ToString(SEUnits.FormatUnit(16, Convert.ToDouble(SEdoc.Variables("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(5).Name
            ' From here each value goes through FormatUnit, with the unit-type code as the first
            ' argument. The row therefore shows the value in the document's unit settings rather
            ' than as the stored number.
            lRows(iCount).RowValue = SEUnits.FormatUnit(15, SEProperties.Item(5).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(6).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(53, SEProperties.Item(6).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(7).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(30, SEProperties.Item(7).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(8).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(27, SEProperties.Item(8).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(9).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(58, SEProperties.Item(9).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(10).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(27, SEProperties.Item(10).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(11).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(27, SEProperties.Item(11).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = SEProperties.Item(12).Name
            lRows(iCount).RowValue = SEUnits.FormatUnit(58, SEProperties.Item(12).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)


            ' Edit mode undoes the open before the last index is set: focus returns to this form,
            ' the part closes without saving and the assembly becomes active again.
            If EditFlag = True Then
                Me.Focus()
                PartDoc.Close(False)
                AssemblyDoc.Activate()

            End If

            ' Reached only when every row succeeded, so a start of 10 gives 22. Any earlier error
            ' is passed on to the caller.
            lRowsLastIndex = iCount

		Catch ex As Exception
			' Throw with no argument passes the original exception on with its stack trace. The
			' Finally block still drops the COM references on every exit, including the early Exit
			' Sub paths.
			Throw
		Finally
            PartDoc = Nothing
            AssemblyDoc = Nothing
			SEdoc = Nothing
			doc = Nothing
		End Try
	End Sub

    ''' <summary>
    ''' Appends the guide subsection with six rows from lRowsStartIndex, using the same spare-slot
    ''' layout as the material section. Any error is passed on to the caller.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            'Add a new subsection
            Dim bCount As Integer = UBound(lSubSection)
            lSubSection(bCount).SubSectionHeading = ""
            lSubSection(bCount).SubSectionType = SubSection.GuideRAck
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Starts at lRowsStartIndex; the paired decrement and increment leave it unchanged.
            Dim iCount As Integer = lRowsStartIndex
            iCount = iCount - 1
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType

            'Add a new row
            lRows(iCount).RowText = GuideGroupTypeOfRack

            ' Only the three listed rack types set a value. Any other TypeOfRack leaves RowValue
            ' as the slot already held it, and each multi-branch choice below follows the same
            ' pattern.
            If RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.LinearRack Then
                lRows(iCount).RowValue = GuideRadioTypeOfRack_1
            ElseIf RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackExternal Then
                lRows(iCount).RowValue = GuideRadioTypeOfRack_2
            ElseIf RackGear.Guide.TypeOfRack = SEERRackGuide.RackType.CircularRackInternal Then
                lRows(iCount).RowValue = GuideRadioTypeOfRack_3
            End If


            ReDim Preserve lRows(UBound(lRows) + 1)

            'Add a new row
            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = GuideGroupRackSpanCalculation

            ' The three span calculation choices map to three captions in order. An unlisted value
            ' again leaves the row value unset.
            If RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.NonSpecified Then
                lRows(iCount).RowValue = GuideRadioRackSpanCalculation_1
            ElseIf RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindAngularRackTravel Then
                lRows(iCount).RowValue = GuideRadioRackSpanCalculation_2
            ElseIf RackGear.Guide.RackSpanCalculation = SEERRackGuide.SpanCalculation.FindLinearRackTravel Then
                lRows(iCount).RowValue = GuideRadioRackSpanCalculation_3
            End If

            ReDim Preserve lRows(UBound(lRows) + 1)

            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = GuideOutputGeometricalParameters

            ' Only two values are mapped here, so any other OutputGeometricalParameters value
            ' leaves the row value as the slot held it.
            If RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.NonSpecified Then
                lRows(iCount).RowValue = GuideOutputGeometricalParameters_1
            ElseIf RackGear.Guide.OutputGeometricalParameters = SEERRackGuide.RackOutGeometricalParameters.FindNoOfTeeth Then
                lRows(iCount).RowValue = GuideOutputGeometricalParameters_2
            End If

            ReDim Preserve lRows(UBound(lRows) + 1)

            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = GuideGroupUnitCorrection

            If RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.NonSpecified Then
                lRows(iCount).RowValue = GuideRadioUnitCorrection_1
            ElseIf RackGear.Guide.UnitCorrection = SEERRackGuide.RackUnitCorrection.User Then
                lRows(iCount).RowValue = GuideRadioUnitCorrection_2
            End If

            ReDim Preserve lRows(UBound(lRows) + 1)

            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = GuideGroupFaceWidth

            ' FaceWidth, like UnitCorrection above, maps only NonSpecified and User to captions.
            If RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.NonSpecified Then
                lRows(iCount).RowValue = GuideRadioFaceWidth_1
            ElseIf RackGear.Guide.FaceWidth = SEERRackGuide.RackFaceWidth.User Then
                lRows(iCount).RowValue = GuideRadioFaceWidth_2
            End If

            ReDim Preserve lRows(UBound(lRows) + 1)


            iCount = iCount + 1
            lRows(iCount).SubSectionType = lSubSection(bCount).SubSectionType
            lRows(iCount).RowText = GuideChkAssemblyRelation

            ' Independent maps to ArrayYesNo(1) and every other relation to ArrayYesNo(0), so
            ' unlike the rows above, this row always receives a value.
            If RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Independent Then
                lRows(iCount).RowValue = ArrayYesNo(1)
            Else
                lRows(iCount).RowValue = ArrayYesNo(0)
            End If

            ReDim Preserve lRows(UBound(lRows) + 1)


            ' Six rows are written, so the last index is the start plus five; a start of 23 gives
            ' 28.
            lRowsLastIndex = iCount


        Catch ex As Exception
            Throw
        End Try
    End Sub
End Class
End Namespace
