' Adds two blocks of report rows for the chain form, using the caller's report arrays. One block
' reads name and value pairs from the active Solid Edge document's seventh property set and
' formats most values through its units of measure. The other block turns the current Chains.Guide
' option settings into caption rows. Both methods use the same array protocol. Each fills the last
' element of lSubSection and then appends a fresh one. Each writes rows from lRowsStartIndex,
' grows lRows by one after every row, and returns the last index written through lRowsLastIndex.
Option Strict Off
Option Explicit On

Imports SELISTCTRLXLib
Imports SEERCommon.SEERReportClass
Imports PriteRa
Imports Microsoft.VisualBasic.ControlChars
Imports SEERModel

Namespace Chain
Partial Friend Class frmChains
	Inherits System.Windows.Forms.Form
	
	
	
	
	''' <summary>
	''' Writes twelve rows, or none if the method exits early. For example, with lRowsStartIndex 5
	''' the rows fill 5 to 16, lRowsLastIndex becomes 16, and lRows gains twelve elements. Any
	''' exception is swallowed, so the caller gets no rows from the point of failure on.
	''' </summary>
	Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
		Dim myApplication As SolidEdge.Framework.Interop.Application
		Dim myPartDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim myProperties As SolidEdge.Framework.Interop.Properties
		Dim myUnitsOfMeasure As SolidEdge.Framework.Interop.UnitsOfMeasure

		Dim mySubSectionIndex As Integer
		Dim myIndex As Integer
        Dim AsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim myEditPartDoc As SolidEdge.Part.Interop.PartDocument

		Try
			' Attaches to a Solid Edge instance that is already running. If none is running, the
			' call throws, the Catch absorbs it and no rows are added.
			myApplication = GetObject(, "SolidEdge.Application")

			' In edit mode, the file of the first selected occurrence is opened. That part then
			' becomes the active document that the rest of the method reads.
			If EditFlag Then
				AsmDoc = myApplication.ActiveDocument
				Dim fName As String
				' Throws if nothing is selected. The Finally block then has no part to close.
				fName = AsmDoc.SelectSet.Item(1).OccurrenceFileName
				myEditPartDoc = myApplication.Documents.Open(fName)
			End If

			myPartDocument = myApplication.ActiveDocument
			' If an assembly is still active, there is no part to read. The method returns, but
			' the Finally block still runs its cleanup.
			If myApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then Exit Sub
			myUnitsOfMeasure = myPartDocument.UnitsOfMeasure
			myProperties = myPartDocument.Properties.Item(7)
			' An empty first property means there is nothing to report. The method leaves before
			' touching either array, so lRowsLastIndex keeps the caller's value.
			If myProperties.Item(1).Value = "" Then
				myPartDocument = Nothing
				myApplication = Nothing
				Exit Sub
			End If

			' The current last subsection slot is claimed for this block. A new slot is then
			' appended, so the next block finds a free one.
			mySubSectionIndex = UBound(lSubSection)

			lSubSection(mySubSectionIndex).SubSectionHeading = ""
			lSubSection(mySubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.eSmallHeading

			ReDim Preserve lSubSection(UBound(lSubSection) + 1)

			myIndex = lRowsStartIndex
			myIndex -= 1

			' Together with the step above, the first row lands exactly at lRowsStartIndex.
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(1).Name
			lRows(myIndex).RowValue = myProperties.Item(1).Value

			' Growing the array after each row keeps a slot free at the next index written. This
			' assumes that lRows already reaches lRowsStartIndex.
			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(2).Name
			lRows(myIndex).RowValue = myProperties.Item(2).Value

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(3).Name
			lRows(myIndex).RowValue = myProperties.Item(3).Value

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(4).Name
			lRows(myIndex).RowValue = myProperties.Item(4).Value

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = DensityCaption
			lRows(myIndex).RowValue = Convert.ToString(myUnitsOfMeasure.FormatUnit(16, Convert.ToDouble(myPartDocument.Variables("PhysicalProperties_Density").Value)))

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(5).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(15, myProperties.Item(5).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(6).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(53, myProperties.Item(6).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(7).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(30, myProperties.Item(7).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(8).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(27, myProperties.Item(8).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(9).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(58, myProperties.Item(9).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(10).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(27, myProperties.Item(10).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(11).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(27, myProperties.Item(11).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			myIndex += 1
			lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
			lRows(myIndex).RowText = myProperties.Item(12).Name
			lRows(myIndex).RowValue = myUnitsOfMeasure.FormatUnit(58, myProperties.Item(12).Value)

			ReDim Preserve lRows(UBound(lRows) + 1)
			' The opened part is closed without saving and the assembly is reactivated before
			' returning. Setting the reference to Nothing stops the Finally block from closing the
			' part a second time.
			If EditFlag Then
				Me.Focus()
				myEditPartDoc.Close(False)
				myEditPartDoc = Nothing
				AsmDoc.Activate()
			End If

			' Set only on the path that completes. After an exception, any rows already written
			' and elements already added to the arrays stay in place.
			lRowsLastIndex = myIndex
		Catch ex As System.Exception
		Finally
			' A part opened for editing and not yet closed is closed without saving, and the
			' assembly becomes active again. Then the references are dropped.
			If myEditPartDoc IsNot Nothing Then
				' Errors during cleanup are ignored, so an exception from the main body is never
				' replaced by one from here.
				Try
					myEditPartDoc.Close(False)
					AsmDoc.Activate()
				Catch
				End Try
			End If
			myEditPartDoc = Nothing
			AsmDoc = Nothing
			myPartDocument = Nothing
			myApplication = Nothing
		End Try

	End Sub
	
	''' <summary>
	''' Writes five rows from the guide settings without calling Solid Edge. For example, with
	''' lRowsStartIndex 10 the rows fill 10 to 14, lRowsLastIndex is 14, and lRows gains five
	''' elements.
	''' </summary>
	Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
		Dim mySubSectionIndex As Integer
		Dim myIndex As Integer
		
		' Fills the current last subsection with a large-heading type, then appends a fresh slot
		' for whatever block comes next.
		mySubSectionIndex = UBound(lSubSection)
		
		lSubSection(mySubSectionIndex).SubSectionHeading = ""
		lSubSection(mySubSectionIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.eLargeHeading
		
		ReDim Preserve lSubSection(UBound(lSubSection) + 1)
		
		myIndex = lRowsStartIndex
		myIndex = myIndex - 1
		
		myIndex = myIndex + 1
		lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
		lRows(myIndex).RowText = groupDesignCriteriaCaption
		' Any value other than BasedOnCenterDistance is reported with the chain-links caption.
		If Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance Then
			lRows(myIndex).RowValue = radioBasedOnCenDistCaption
		Else
			lRows(myIndex).RowValue = radioBasedOnNumChainLinksCaption
		End If
		
		ReDim Preserve lRows(UBound(lRows) + 1)
		myIndex = myIndex + 1
		lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
		lRows(myIndex).RowText = groupLoadCalculationCaption
		' Three cases are checked in order. Any value that is neither CalculatePower nor
		' CalculateSpeed is reported as torque.
		If Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculatePower Then
			lRows(myIndex).RowValue = radioCalculatePowerCaption
		ElseIf Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateSpeed Then 
			lRows(myIndex).RowValue = radioCalculateSpeedCaption
		Else
			lRows(myIndex).RowValue = radioCalculateTorqueCaption
		End If
		
		ReDim Preserve lRows(UBound(lRows) + 1)
		myIndex = myIndex + 1
		lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
		lRows(myIndex).RowText = groupDesignMethodCaption
		If Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketTeeth Then
			lRows(myIndex).RowValue = radioBasedOnSprocketTeethCaption
		Else
			lRows(myIndex).RowValue = radioBasedOnTransRatioCaption
		End If
		
		ReDim Preserve lRows(UBound(lRows) + 1)
		myIndex = myIndex + 1
		lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
		lRows(myIndex).RowText = groupNumberOfChainLinksCaption
		' Only OddEven gets its own caption. Every other value is reported with the even caption.
		If Chains.Guide.NumOfChainLinks = SEERChainsGuide.ChainsNumOfChainLinks.OddEven Then
			lRows(myIndex).RowValue = radioOddEvenCaption
		Else
			lRows(myIndex).RowValue = radioEvenCaption
		End If
		
		ReDim Preserve lRows(UBound(lRows) + 1)
		myIndex = myIndex + 1
		lRows(myIndex).SubSectionType = lSubSection(mySubSectionIndex).SubSectionType
		lRows(myIndex).RowText = chkAssemblyRelationCaption
		' NO selects element 0 of strYesNo and every other value selects element 1.
		If Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.NO Then
			lRows(myIndex).RowValue = strYesNo(0)
		Else
			lRows(myIndex).RowValue = strYesNo(1)
		End If
		
		ReDim Preserve lRows(UBound(lRows) + 1)
		
		' Points at the fifth row. The free element after it, added by the last ReDim, is where
		' the next block's rows can start.
		lRowsLastIndex = myIndex
		
	End Sub
End Class
End Namespace
