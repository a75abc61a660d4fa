' Builds two report sections: material rows read from a Solid Edge document's property set, and
' input-guide rows from the choices held in VBelt.Guide. Both methods share one protocol. They
' fill the last slot of lSubSection and then grow it by one, leaving an empty slot for the next
' section. They write rows from lRowsStartIndex upward, growing lRows by one after each write so
' the next index exists. They return the last written row through lRowsLastIndex. Exceptions are
' swallowed, so after a failure lRowsLastIndex keeps whatever value the caller passed in.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports PriteRa
Imports SEERCommon
Imports SEERModel
Namespace VBelt
Partial Friend Class frmVBelt
	Inherits System.Windows.Forms.Form

	' VBELT-INPUT-GUIDE REPORT

    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim iRowIndex, lSubSectionLastIndex As Integer
		Dim SEApplication As SolidEdge.Framework.Interop.Application
		Dim SEDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
		Dim SEProperties As SolidEdge.Framework.Interop.Properties
		Dim UnitsOfMeasure As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim SEAssemblyDocument As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim SEPartDocument As SolidEdge.Part.Interop.PartDocument = Nothing
        Dim PartFileName As String

        Try
            ' Attaches to a running Solid Edge session. If none is running, this throws and the
            ' catch ends the method with nothing added.
            SEApplication = GetObject(, "SolidEdge.Application")
            ' TESTA SE PEIO DE EDICAO
            If EditFlag Then
                ' In edit mode, the file of the first selected occurrence is opened so its
                ' properties can be read. The collection is 1-based, so this fails when nothing is
                ' selected.
                SEAssemblyDocument = SEApplication.ActiveDocument
                PartFileName = SEAssemblyDocument.SelectSet.Item(1).OccurrenceFileName
                SEPartDocument = SEApplication.Documents.Open(PartFileName)
            End If
            ' After the Open call, the active document is the newly opened part, not the assembly.
            SEDocument = SEApplication.ActiveDocument
            ' This exit still runs the Finally block below, which closes any part opened for
            ' editing and reactivates the assembly.
            If (SEApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument) Then
                Exit Sub
            End If
            UnitsOfMeasure = SEDocument.UnitsOfMeasure
            ' All material rows below come from this one property set, taken by position rather
            ' than by name.
            SEProperties = SEDocument.Properties.Item(7)
            ' An empty first property skips the whole section: no sub-section, no rows, and
            ' lRowsLastIndex stays unchanged.
            If SEProperties.Item(1).Value = "" Then
                SEDocument = Nothing
                SEApplication = Nothing
                Exit Sub
            End If
            ' The first property's value serves both as the sub-section heading and as the first
            ' row's value.
            lSubSectionLastIndex = UBound(lSubSection)
            lSubSection(lSubSectionLastIndex).SubSectionHeading = SEProperties.Item(1).Value
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.Material
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            iRowIndex = lRowsStartIndex
            ' The decrement undoes the increment before each row, so the first row lands exactly
            ' at lRowsStartIndex.
            iRowIndex = iRowIndex - 1
            'Standard
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(1).Name
            lRows(iRowIndex).RowValue = SEProperties.Item(1).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'UTS
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(2).Name
            lRows(iRowIndex).RowValue = SEProperties.Item(2).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Stand
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(3).Name
            lRows(iRowIndex).RowValue = SEProperties.Item(3).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Descr
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(4).Name
            lRows(iRowIndex).RowValue = SEProperties.Item(4).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' A_50
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = DensityCaption
            ' Density is the only row read from a document variable instead of the property set,
            ' and its caption comes from a form field. The value is converted to Double before
            ' being formatted with the given unit-type code.
            lRows(iRowIndex).RowValue = Convert.ToString(UnitsOfMeasure.FormatUnit(16 , Convert.ToDouble(SEDocument.Variables.Item("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            'ITMhMod
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(5).Name
            ' Properties 5 to 12 are passed raw to FormatUnit, each with its own unit-type code.
            ' Properties 1 to 4 are copied as they stand.
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(15, SEProperties.Item(5).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'IMPLY
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(6).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(53, SEProperties.Item(6).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'E_PSI
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(7).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(30, SEProperties.Item(7).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'EU_PSI
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(8).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, SEProperties.Item(8).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Sm_Ten
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(9).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(58, SEProperties.Item(9).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Sm_Com
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(10).Name
            ' Sm_Com, Fat_Lim and EU_PSI share one unit-type code, and Sm_Ten and Syld_Ten share
            ' another.
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, SEProperties.Item(10).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Fat_Lim
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(11).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(27, SEProperties.Item(11).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            'Syld_Ten
            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = SEProperties.Item(12).Name
            lRows(iRowIndex).RowValue = UnitsOfMeasure.FormatUnit(58, SEProperties.Item(12).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Closing the part here without saving and clearing the reference means the Finally
            ' block finds it Nothing and does not close it a second time.
            If EditFlag = True Then
                Me.Focus()
                SEPartDocument.Close(False)
                SEPartDocument = Nothing
                SEAssemblyDocument.Activate()
            End If
            ' This line runs only on the success path. Thirteen rows are written, so a start index
            ' of 5 returns 17.
            lRowsLastIndex = iRowIndex
        Catch ex As Exception
        Finally
            ' A part opened for editing and not yet closed is closed without saving, and the
            ' assembly becomes active again.
            If SEPartDocument IsNot Nothing Then
                Try
                    SEPartDocument.Close(False)
                    SEAssemblyDocument.Activate()
                Catch
                End Try
            End If
            ' Releases the COM references whether the method returned early, failed or finished.
            SEPartDocument = Nothing
            SEAssemblyDocument = Nothing
            SEDocument = Nothing
            SEApplication = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Writes four rows, one per guide choice. Each row's text is a group caption and its value is
    ''' the option caption matching the stored enum value.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Try
            Dim iRowIndex, lSubSectionLastIndex As Integer

            ' The guide sub-section has an empty heading, unlike the material section, whose
            ' heading is the material's first property value.
            lSubSectionLastIndex = UBound(lSubSection)
            lSubSection(lSubSectionLastIndex).SubSectionHeading = ""
            lSubSection(lSubSectionLastIndex).SubSectionType = SEERReportClass.SubSection.Guide
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' There is no decrement here, unlike the material method. The first row is written
            ' directly at lRowsStartIndex, so lRows must already reach that index.
            iRowIndex = lRowsStartIndex
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = GuideGroupDesignCriteria
            ' A stored value of 0 maps to the first option caption and BasedOnBeltPitchLength to
            ' the second. Any other value leaves RowValue as it was, typically an empty slot from
            ' the previous ReDim.
            If VBelt.Guide.DesignCriteria = 0 Then
                lRows(iRowIndex).RowValue = GuideOptionDesignCriteria_1
            ElseIf VBelt.Guide.DesignCriteria = SEERVBeltGuide.VBeltDesignCriteria.BasedOnBeltPitchLength Then
                lRows(iRowIndex).RowValue = GuideOptionDesignCriteria_2
            End If
            ReDim Preserve lRows(UBound(lRows) + 1)

            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = GuideGroupLoadCalculation
            ' Three outcomes are handled: 0, CalculateTorque and CalculateSpeed. Each selects the
            ' matching option caption from 1 to 3.
            If VBelt.Guide.LoadCalculation = 0 Then
                lRows(iRowIndex).RowValue = GuideOptionLoadCalculation_1
            ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateTorque Then
                lRows(iRowIndex).RowValue = GuideOptionLoadCalculation_2
            ElseIf VBelt.Guide.LoadCalculation = SEERVBeltGuide.VBeltLoadCalculation.CalculateSpeed Then
                lRows(iRowIndex).RowValue = GuideOptionLoadCalculation_3
            End If
            ReDim Preserve lRows(UBound(lRows) + 1)

            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = GuideGroupDesignMethod
            ' Same two-way mapping as the design criteria. Zero gives the first caption and
            ' BasedOnTransmissionRatio gives the second.
            If VBelt.Guide.DesignMethod = 0 Then
                lRows(iRowIndex).RowValue = GuideOptionDesignMethod_1
            ElseIf VBelt.Guide.DesignMethod = SEERVBeltGuide.VBeltDesignMethod.BasedOnTransmissionRatio Then
                lRows(iRowIndex).RowValue = GuideOptionDesignMethod_2
            End If
            ReDim Preserve lRows(UBound(lRows) + 1)

            iRowIndex = iRowIndex + 1
            lRows(iRowIndex).SubSectionType = lSubSection(lSubSectionLastIndex).SubSectionType
            lRows(iRowIndex).RowText = GuideChkAssemblyRelation
            ' The checkbox state is shown through ArrayYesNo. A value of 0 uses entry 0 and Yes
            ' uses entry 1.
            If VBelt.Guide.AssemblyRelation = 0 Then
                lRows(iRowIndex).RowValue = ArrayYesNo(0)
            ElseIf VBelt.Guide.AssemblyRelation = SEERVBeltGuide.VBeltAssemblyRelation.Yes Then
                lRows(iRowIndex).RowValue = ArrayYesNo(1)
            End If
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Four rows are written, so a start index of 20 returns 23. If an exception occurs
            ' earlier, this line is skipped and the caller's value stands.
            lRowsLastIndex = iRowIndex
        Catch ex As Exception
        End Try
    End Sub
End Class
End Namespace
