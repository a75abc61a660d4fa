' Builds two blocks of rows for the sync belt form's report: one from a part's material properties
' read out of a running Solid Edge session, and one from the design choices held in
' SyncBelt.Guide. Both methods share the caller's SubSection and Row arrays. Each claims the last
' SubSection slot and writes consecutive rows from a given start index. After every slot it fills,
' it grows the array by one, so the array always ends in an empty slot for the next block. Each
' returns the index of its last written row so the caller can chain blocks.
Imports SEERCommon
Imports PriteRa
Imports SEERCalcServices.SyncBelt
Imports SEERCalcServices.SpurGear
Imports SEERCalcServices.SpurGear.SpurGear

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Adds one SS_Dimension subsection and 13 rows: properties 1 to 4, density, then properties 5
    ''' to 12 of property set 7. If Solid Edge is not running, no part is open, the active document
    ''' is an assembly, or the first property is empty, the arrays are left as they are and
    ''' lRowsLastIndex keeps the caller's value. Any exception is swallowed the same way, so callers
    ''' cannot tell a failure from an empty result.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lSEApplication As SolidEdge.Framework.Interop.Application
        Dim lSEActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim lSEProperties As SolidEdge.Framework.Interop.Properties
        Dim lSEUnitOfMeasure As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim lSEActiveAssemblyDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim lSEActivePartDoc As SolidEdge.Part.Interop.PartDocument = Nothing
        Try
            Dim lCtr As Integer
            Dim lCtrSubSection As Integer

            ' GetObject with no path attaches to the already running Solid Edge instance; if there
            ' is none it throws and the Catch below leaves the report unchanged.
            lSEApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

            ' In edit mode the active document is taken to be an assembly with a belt occurrence
            ' selected; the first selected occurrence's file is opened as a part so its material
            ' can be read, and it is closed again further down.
            If EditFlag = True Then
                lSEActiveAssemblyDoc = CType(lSEApplication.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)

                Dim lSESWFileName As String = CType(lSEActiveAssemblyDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                lSEActivePartDoc = CType(lSEApplication.Documents.Open(lSESWFileName), SolidEdge.Part.Interop.PartDocument)
            End If
            lSEActiveDoc = CType(lSEApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            ' Reached only when no part document is active, for example an assembly outside edit
            ' mode; no rows are produced.
            If lSEApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If

            lSEUnitOfMeasure = lSEActiveDoc.UnitsOfMeasure
            ' Property set 7 supplies the name and value of every row except density, by fixed
            ' item positions 1 to 12.
            lSEProperties = lSEActiveDoc.Properties.Item(7)

            ' An empty first value means there is nothing to report, so the method stops before
            ' touching either array; in edit mode the Finally block still closes the opened part.
            If lSEProperties.Item(1).Value = "" Then
                lSEActiveDoc = Nothing
                lSEApplication = Nothing
                Exit Sub
            End If

            ' The caller's last SubSection slot is filled and a new empty slot appended, so the
            ' subsection index used by every row below stays fixed.
            lCtrSubSection = UBound(lSubSection)
            lSubSection(lCtrSubSection).SubSectionHeading = ""
            lSubSection(lCtrSubSection).SubSectionType = SEERReportClass.SubSection.SS_Dimension

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The minus one and plus one cancel, so the first row lands exactly at
            ' lRowsStartIndex. That slot must already exist; each later slot is created by the
            ' ReDim just before it.
            lCtr = lRowsStartIndex
            lCtr = lCtr - 1

            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            ' Items 1 to 4 are copied as plain text with no unit formatting.
            lRows(lCtr).RowText = lSEProperties.Item(1).Name
            lRows(lCtr).RowValue = CStr(lSEProperties.Item(1).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(2).Name
            lRows(lCtr).RowValue = CStr(lSEProperties.Item(2).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(3).Name
            lRows(lCtr).RowValue = CStr(lSEProperties.Item(3).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(4).Name
            lRows(lCtr).RowValue = CStr(lSEProperties.Item(4).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = DensityCaption

            ' Density is not in the property set; it is read from the document variable
            ' PhysicalProperties_Density and formatted in the document's density unit.
            lRows(lCtr).RowValue = System.Convert.ToString(lSEUnitOfMeasure.FormatUnit(
                                                               SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDensity,
                                                               System.Convert.ToDouble(lSEActiveDoc.Variables("PhysicalProperties_Density").Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(5).Name
            ' Items 5 to 12 are numeric and are formatted through the document's units of measure,
            ' each with the unit type matching its quantity.
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitCoefficientOfThermalExpansion, CDbl(lSEProperties.Item(5).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(6).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitThermalConductivity, CDbl(lSEProperties.Item(6).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(7).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitHeatCapacity, CDbl(lSEProperties.Item(7).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(8).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, CDbl(lSEProperties.Item(8).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(9).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitScalar, CDbl(lSEProperties.Item(9).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(10).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, CDbl(lSEProperties.Item(10).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(11).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, CDbl(lSEProperties.Item(11).Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)
            lCtr = lCtr + 1
            lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
            lRows(lCtr).RowText = lSEProperties.Item(12).Name
            lRows(lCtr).RowValue = CStr(lSEUnitOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitScalar, CDbl(lSEProperties.Item(12).Value)))

            ' Leaves the usual empty spare slot after the thirteenth row.
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' On the normal path the opened part is closed without saving and the assembly
            ' reactivated here. Clearing the reference stops the Finally block from closing it a
            ' second time.
            If EditFlag = True Then
                Me.Focus()
                lSEActivePartDoc.Close(False)
                lSEActivePartDoc = Nothing
                lSEActiveAssemblyDoc.Activate()
            End If

            ' With start index 10, rows 10 to 22 are written and 22 is returned.
            lRowsLastIndex = lCtr
        Catch ex As Exception
        Finally
            ' A part opened for editing and not yet closed is closed without saving, and the
            ' assembly becomes active again.
            If lSEActivePartDoc IsNot Nothing Then
                ' Errors while closing or reactivating are ignored so the references below are
                ' still released.
                Try
                    lSEActivePartDoc.Close(False)
                    lSEActiveAssemblyDoc.Activate()
                Catch
                End Try
            End If
            lSEActivePartDoc = Nothing
            lSEActiveAssemblyDoc = Nothing
            lSEActiveDoc = Nothing
            lSEApplication = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Adds one SS_Guide subsection with four rows, one each for design criteria, load calculation,
    ''' design method and assembly relation, and returns the index of the fourth. Each row's value
    ''' is the caption chosen by the matching SyncBelt.Guide setting. A setting outside the members
    ''' tested leaves that row's value as it was.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lCtr As Integer
        Dim lCtrSubSection As Integer

        lCtrSubSection = UBound(lSubSection)
        lSubSection(lCtrSubSection).SubSectionHeading = ""
        lSubSection(lCtrSubSection).SubSectionType = SEERReportClass.SubSection.SS_Guide

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)
        ' Unlike the material block, there is no step back and forward: the first row goes
        ' straight to lRowsStartIndex, so start 5 writes rows 5 to 8 and returns 8.
        lCtr = lRowsStartIndex

        lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
        lRows(lCtr).RowText = GuideGroupDesignCriteria
        ' Only NotSelected and BasedOnBeltPitchLength are mapped; for any other value the row
        ' keeps its earlier RowValue.
        If SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.NotSelected Then
            lRows(lCtr).RowValue = GuideOptionDesignCriteria_1
        ElseIf SyncBelt.Guide.DesignCriteria = SEERSyncBeltGuide.SyncBeltDesignCriteria.BasedOnBeltPitchLength Then
            lRows(lCtr).RowValue = GuideOptionDesignCriteria_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        lCtr = lCtr + 1
        lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
        lRows(lCtr).RowText = GuideGroupLoadCalculation
        If SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.NotSelected Then
            lRows(lCtr).RowValue = GuideOptionLoadCalculation_1
        ElseIf SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateTorque Then
            lRows(lCtr).RowValue = GuideOptionLoadCalculation_2
        ElseIf SyncBelt.Guide.LoadCalculation = SEERSyncBeltGuide.SyncBeltLoadCalculation.CalculateSpeed Then
            lRows(lCtr).RowValue = GuideOptionLoadCalculation_3
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        lCtr = lCtr + 1
        lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
        lRows(lCtr).RowText = GuideGroupDesignMethod
        If SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.NotSelected Then
            lRows(lCtr).RowValue = GuideOptionDesignMethod_1
        ElseIf SyncBelt.Guide.DesignMethod = SEERSyncBeltGuide.SyncBeltDesignMethod.BasedOnTransmissionRatio Then
            lRows(lCtr).RowValue = GuideOptionDesignMethod_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        lCtr = lCtr + 1
        lRows(lCtr).SubSectionType = lSubSection(lCtrSubSection).SubSectionType
        lRows(lCtr).RowText = GuideChkAssemblyRelation
        If SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.NotSelected Then
            ' NotSelected takes ArrayYesNo index 0 and Yes takes index 1; other values leave the
            ' row value unset.
            lRows(lCtr).RowValue = ArrayYesNo(0)
        ElseIf SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Yes Then
            lRows(lCtr).RowValue = ArrayYesNo(1)
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)
        ' The ReDim above leaves the spare empty slot after the fourth row, matching the pattern
        ' the next block expects.
        lRowsLastIndex = lCtr

    End Sub

End Class
End Namespace
