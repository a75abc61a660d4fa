' Builds report sections for the shaft form by writing into the caller's subsection and row
' arrays: material data held by the form, material data read from a Solid Edge document, and
' support and load results for the XY and XZ planes. Every section method follows the same
' protocol. It fills the current last element of lSubSection and grows that array by one. It
' writes rows from lRowsStartIndex on, grows lRows by one after each row, and returns the index of
' the last row it wrote through lRowsLastIndex. The Solid Edge and results methods need a running
' Solid Edge instance, because values are read or formatted through its documents.
Imports System.Math
Imports SEERCommon.SEERReportClass
Imports SEERCommon.SEERReportClass.SubSection
Imports SEERModel
Imports SolidEdge.Assembly.Interop

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Assemble the report 
    ''' </summary>
    ''' <param name="lSubSection">SubSection Collection</param>
    ''' <param name="lRows">Row Collection</param>
    ''' <param name="lRowsStartIndex">Row start index</param>
    ''' <param name="lRowsLastIndex">Row end index</param>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        ' Index of the row being written; it is pre-incremented before every row.
        Dim idxRows As Integer

        Dim LastSubSectionIndex As Integer

        ' The last subsection element is the open slot this section fills; lSubSection must
        ' already have at least one element, otherwise UBound is -1 and the With fails.
        LastSubSectionIndex = UBound(lSubSection)
        With lSubSection(LastSubSectionIndex)
            .SubSectionHeading = ""
            .SubSectionType = SubSection.Material
        End With

        ' Growing by one after filling keeps a blank slot at the end for the next section, so the
        ' caller never has to pre-size the array.
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        idxRows = lRowsStartIndex
        ' Starting one below lRowsStartIndex lets every block pre-increment, so the first row
        ' lands exactly on lRowsStartIndex; that element must already exist because each row is
        ' written before its ReDim.
        idxRows -= 1

        idxRows += 1
        ' Every row carries its subsection's type, which ties it to the slot filled above.
        lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
        lRows(idxRows).RowText = strMaterial
        ' There is no Try here, so a MaterialIndex outside arrMaterialNames throws straight to the
        ' caller with nothing assigned to lRowsLastIndex.
        lRows(idxRows).RowValue = arrMaterialNames(MaterialIndex)
        ReDim Preserve lRows(UBound(lRows) + 1)


        idxRows += 1
        lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
        lRows(idxRows).RowText = strModofElasticity
        lRows(idxRows).RowValue = ModOfElas
        lRows(idxRows).RowUnit = strUnit_MPA
        ReDim Preserve lRows(UBound(lRows) + 1)

        idxRows += 1
        lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
        lRows(idxRows).RowText = strModofRigidity
        lRows(idxRows).RowValue = ModOfRigidity
        lRows(idxRows).RowUnit = strUnit_MPA
        ReDim Preserve lRows(UBound(lRows) + 1)

        idxRows += 1
        lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
        lRows(idxRows).RowText = strSpecificMass
        lRows(idxRows).RowValue = Rho
        lRows(idxRows).RowUnit = strUnit_kgm3
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' This is the index of the last row written, not a count: with a start of 5 the four rows
        ' occupy 5 to 8, so 8 is returned and lRows ends with UBound 9.
        lRowsLastIndex = idxRows

    End Sub

    ''' <summary>
    ''' Assemble the report 
    ''' </summary>
    ''' <param name="lSubSection">SubSection Collection</param>
    ''' <param name="lRows">Row Collection</param>
    ''' <param name="lRowsStartIndex">Row start index</param>
    ''' <param name="lRowsLastIndex">Row end index</param>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim idxRows As Integer

        Dim LastSubSectionIndex As Integer

        Dim swApp As SolidEdge.Framework.Interop.Application
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim swProp As SolidEdge.Framework.Interop.Properties
        Dim swUOM As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim swAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim swPartDoc As SolidEdge.Part.Interop.PartDocument

        Try

            ' GetObject attaches to an already running Solid Edge instance; if none is running the
            ' exception goes to the Catch below, and no subsection or rows are added.
            swApp = GetObject(, "SolidEdge.Application")
            ' In edit mode the active document is an assembly, so the file of the first selected
            ' occurrence is opened as a part; ActiveDocument is read next on the expectation that
            ' the opened part is now active.
            If EditFlag = True Then
                swAsmDoc = swApp.ActiveDocument
                Dim FileName As String
                FileName = swAsmDoc.SelectSet.Item(1).OccurrenceFileName
                swPartDoc = CType(swApp.Documents.Open(FileName), SolidEdge.Part.Interop.PartDocument)
            End If
            swDoc = CType(swApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            ' If the active document is still an assembly, the section is skipped with no
            ' subsection, no rows and lRowsLastIndex unchanged; the Finally block still releases
            ' the references.
            If swApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If
            swUOM = swDoc.UnitsOfMeasure
            ' Rows are read from the seventh property set; when its first item's value is empty
            ' the section is skipped, and a part opened for editing is closed unsaved before the
            ' assembly is reactivated.
            swProp = CType(swDoc.Properties.Item(7), SolidEdge.Framework.Interop.Properties)
            If swProp.Item(1).Value = "" Then
                If swPartDoc IsNot Nothing Then
                    swPartDoc.Close(False)
                    swAsmDoc.Activate()
                End If
                swPartDoc = Nothing
                swAsmDoc = Nothing
                swDoc = Nothing
                swApp = Nothing
                Exit Sub
            End If

            ' Same subsection protocol as the form-data version, but the slot is tagged
            ' MaterialSE.
            LastSubSectionIndex = UBound(lSubSection)
            With lSubSection(LastSubSectionIndex)
                .SubSectionHeading = ""
                .SubSectionType = MaterialSE
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            idxRows = lRowsStartIndex
            idxRows -= 1

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            ' Items 1 to 4 use the property's own Name as caption and its raw Value without unit
            ' formatting.
            lRows(idxRows).RowText = swProp.Item(1).Name
            lRows(idxRows).RowValue = swProp.Item(1).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(2).Name
            lRows(idxRows).RowValue = swProp.Item(2).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(3).Name
            lRows(idxRows).RowValue = swProp.Item(3).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(4).Name
            lRows(idxRows).RowValue = swProp.Item(4).Value
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = DensityCaption
            ' Density comes from the document variable PhysicalProperties_Density rather than from
            ' the property set; CDbl throws on a non-numeric value, which lands in the Catch.
            lRows(idxRows).RowValue = CStr(swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDensity, CDbl(swDoc.Variables.Item("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(5).Name
            ' Items 5 to 12 are each passed to FormatUnit with their own unit type, so the text
            ' follows the document's unit settings.
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitCoefficientOfThermalExpansion, swProp.Item(5).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(6).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitThermalConductivity, swProp.Item(6).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(7).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitHeatCapacity, swProp.Item(7).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(8).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, swProp.Item(8).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(9).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitScalar, swProp.Item(9).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(10).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, swProp.Item(10).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(11).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForcePerArea, swProp.Item(11).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            idxRows += 1
            lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
            lRows(idxRows).RowText = swProp.Item(12).Name
            lRows(idxRows).RowValue = swUOM.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitScalar, swProp.Item(12).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' The opened part is closed without saving and the assembly reactivated only after all
            ' thirteen rows are read, so lRowsLastIndex ends at start + 12.
            If EditFlag = True Then
                Me.Focus()
                swPartDoc.Close(False)
                swAsmDoc.Activate()
            End If

            ' Only reached on success; after an exception lRowsLastIndex keeps its incoming value
            ' even though the subsection slot and some rows may already be written.
            lRowsLastIndex = idxRows

        Catch ex As Exception
            ' Cleanup after a failure closes the part opened in edit mode; errors from closing or
            ' reactivating are swallowed so they don't mask the first one.
            If swPartDoc IsNot Nothing Then
                Try
                    swPartDoc.Close(False)
                    swAsmDoc.Activate()
                Catch
                End Try
            End If

        Finally
            ' Runs on every path, including both early Exit Sub branches, so no document reference
            ' outlives the call.
            swPartDoc = Nothing
            swAsmDoc = Nothing
            swDoc = Nothing
            swApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Assemble the report 
    ''' </summary>
    ''' <param name="lSubSection">SubSection Collection</param>
    ''' <param name="lRows">Row Collection</param>
    ''' <param name="lRowsStartIndex">Row start index</param>
    ''' <param name="lRowsLastIndex">Row end index</param>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)


    End Sub

    ''' <summary>
    ''' Assemble the report 
    ''' </summary>
    ''' <param name="lSubSection">SubSection Collection</param>
    ''' <param name="lRows">Row Collection</param>
    ''' <param name="lRowsStartIndex">Row start index</param>
    ''' <param name="lRowsLastIndex">Row end index</param>
    Private Sub InitializeReportFor_Results(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)

        Dim idxRows As Integer
        Dim LastSubSectionIndex, i As Integer
        Dim swDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' Any failure, including recalculation or GetObject, is caught and ignored; rows already
        ' written stay in place and lRowsLastIndex is left unchanged.
        Try

            'Recalculate an refresh result list
            Calculations(False)

            ' The active document is needed only for its UnitsOfMeasure, which turn every value
            ' below into display text.
            Dim swApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
            swDoc = CType(swApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            idxRows = lRowsStartIndex
            idxRows -= 1

            ' The XY results become the first of two subsections, headed by the XY group box text.
            LastSubSectionIndex = UBound(lSubSection)
            With lSubSection(LastSubSectionIndex)
                .SubSectionHeading = groupXYPlane.Text
                .SubSectionType = Results_XYPlane
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' Supports are indexed from 1 to SupportCount; each plane yields 2 × SupportCount +
            ' LoadCount rows, so 3 supports and 2 loads give 8 rows per plane and lRowsLastIndex =
            ' start + 15.
            For i = 1 To mShaft.SupportCount
                lbl.Text = strReactionAtSupport
                ' The caption is the label text followed by a space and the support number, for
                ' example the reaction text plus " 2"; the field keeps only the most recent
                ' caption.
                SELResultsXYPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXYPlane_Row

                ' Reactions are formatted as forces using the document's default precision, with
                ' no precision argument.
                lRows(idxRows).RowValue = CStr(swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForce, mShaft.Supports(CShort(i)).Reaction_XYPlane))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i = 1 To mShaft.SupportCount
                lbl.Text = strRotationAtSupport
                SELResultsXYPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXYPlane_Row

                ' Rotations pass AnglePrecision from the shaft's unit settings as the precision
                ' argument.
                lRows(idxRows).RowValue = CStr(swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle, mShaft.Supports(CShort(i)).Rotation_XYPlane, mShaft.UOM.AnglePrecision))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i


            For i = 1 To mShaft.LoadCount
                lbl.Text = strDeflectionAtLoad
                SELResultsXYPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXYPlane_Row
                ' CInt rounds each load position to the nearest whole index into arrDeflection_XY,
                ' with halves going to the even number (12.5 gives 12, 13.5 gives 14); the stored
                ' deflection is divided by 1000 before it is formatted as a distance, so 0.25
                ' becomes 0.00025.
                lRows(idxRows).RowValue = (swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, arrDeflection_XY(CInt(LoadDistance_FromFirstElement(i))) / 1000.0#, mShaft.UOM.LengthPrecision))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            '-------------------------------------------------------------------------
            '---------------------- RESULTS AT XZ PLANE ------------------------------
            '-------------------------------------------------------------------------   

            LastSubSectionIndex = UBound(lSubSection)
            ' LastSubSectionIndex is read again after the growth, so this fills the new slot and
            ' the XZ rows are tagged Results_XZPlane.
            With lSubSection(LastSubSectionIndex)
                .SubSectionHeading = groupXZPlane.Text
                .SubSectionType = Results_XZPlane
            End With

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The XZ loops mirror the XY ones, reading the _XZPlane reactions and rotations and
            ' arrDeflection_XZ, with the same captions and unit handling.
            For i = 1 To mShaft.SupportCount
                lbl.Text = strReactionAtSupport
                SELResultsXZPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXZPlane_Row

                lRows(idxRows).RowValue = CStr(swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitForce, mShaft.Supports(CShort(i)).Reaction_XZPlane))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i = 1 To mShaft.SupportCount
                lbl.Text = strRotationAtSupport
                SELResultsXZPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXZPlane_Row

                lRows(idxRows).RowValue = CStr(swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitAngle, mShaft.Supports(CShort(i)).Rotation_XZPlane, mShaft.UOM.AnglePrecision))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            For i = 1 To mShaft.LoadCount
                lbl.Text = strDeflectionAtLoad
                SELResultsXZPlane_Row = lbl.Text & " " & i
                idxRows += 1
                lRows(idxRows).SubSectionType = lSubSection(LastSubSectionIndex).SubSectionType
                lRows(idxRows).RowText = SELResultsXZPlane_Row
                ' The same rounding of the load index and division by 1000 as in the XY deflection
                ' rows apply here.
                lRows(idxRows).RowValue = (swDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, arrDeflection_XZ(CInt(LoadDistance_FromFirstElement(i))) / 1000.0#, mShaft.UOM.LengthPrecision))

                ReDim Preserve lRows(UBound(lRows) + 1)
            Next i

            ' Set only when both planes complete.
            lRowsLastIndex = idxRows

        Catch ex As Exception
        Finally
            ' Only the document reference is released here; swApp is declared inside the Try and
            ' is out of scope.
            swDoc = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Assemble the report 
    ''' </summary>
    ''' <param name="lSubSection">SubSection Collection</param>
    ''' <param name="lRows">Row Collection</param>
    ''' <param name="lRowsStartIndex">Row start index</param>
    ''' <param name="lRowsLastIndex">Row end index</param>
    Private Sub InitializeReportFor_FailureReasons(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)


    End Sub

End Class
End Namespace
