' Builds three blocks of a spur gear report from the form's state: material stresses, material
' data read from a running Solid Edge document, and the guide choices. Each builder claims the
' last element of lSubSection as its subsection, then grows that array by one so a blank slot
' stays at the end for the next builder. Rows are written into lRows from lRowsStartIndex onward,
' and the array grows by one after each row. lRowsLastIndex returns the index of the last row
' written. The material-from-Solid-Edge builder may add nothing, and then it leaves both arrays as
' they were.
Imports SEERBase
Imports SEERCommon
Imports SEERCommon.ErrorLogger
Imports SEERCommon.Calculate
Imports SEERCommon.Utils
Imports SolidEdge.Framework.Interop
Imports CrystalDecisions.CrystalReports.Engine
Imports SEERModel

Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

#Region "Declarations"
#End Region

    ''' <summary>
    ''' Writes six rows under a MaterialDetailTable subsection: material, contact stress and bending
    ''' stress for the pinion, then the same three for the gear. lRows(lRowsStartIndex) must already
    ''' exist. Example: UBound 10 and start 10 writes rows 10 to 15 and ends with UBound 16 and
    ''' lRowsLastIndex 15.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim X As Integer
        Dim ArrayIndex As Integer
        ArrayIndex = UBound(lSubSection)
        lSubSection(ArrayIndex).SubSectionHeading = ""
        lSubSection(ArrayIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.MaterialDetailTable

        ' The filled slot is kept, and the new blank element becomes the slot the next builder
        ' fills.
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        X = lRowsStartIndex
        'add row  
        'pinion ----------------------
        X -= 1
        ' This cancels the decrement above, so the first row lands exactly at lRowsStartIndex, and
        ' every block below simply advances X by one.
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = AdvancedPinion & " " & MaterialCaption

        ' The displayed material is looked up in ArrayMaterial by the pinion's material id; the
        ' gear row below uses mat2ID.
        lRows(X).RowValue = ArrayMaterial(mat1ID)

        ' Growing after each write keeps one spare element past X, so the next X += 1 never
        ' indexes beyond the array.
        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = MaterialContactStress
        lRows(X).RowValue = SpurGear.ContactStress1

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = MaterialBendingStress
        lRows(X).RowValue = SpurGear.BendingStress1

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        'gear -----------------------
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = AdvancedGear & " " & MaterialCaption
        lRows(X).RowValue = ArrayMaterial(mat2ID)

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = MaterialContactStress
        lRows(X).RowValue = SpurGear.ContactStress2

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row
        X += 1
        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = MaterialBendingStress
        lRows(X).RowValue = SpurGear.BendingStress2

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' Six rows were written, so this is lRowsStartIndex + 5.
        lRowsLastIndex = X
    End Sub

    ''' <summary>
    ''' Attaches to a running Solid Edge session and writes thirteen rows under a MaterialSEyTable
    ''' subsection. Four rows are name/value pairs from the document's seventh property set, one is
    ''' the formatted density, and eight are unit-formatted values of further properties from that
    ''' set. If the active document is an assembly, or the set's first value is empty, it exits
    ''' without touching the arrays.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim X As Integer
        ' -1 means no subsection slot has been claimed yet, so the Catch block only rolls back
        ' once writing has begun.
        Dim ArrayIndex As Integer = -1
        Dim RowsUBound As Integer
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim Properties As SolidEdge.Framework.Interop.Properties
        Dim UOMs As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim SEAssemDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim SEPartDoc As SolidEdge.Part.Interop.PartDocument
        Dim SeldocPart As String
        Try
            ' GetObject with no path attaches to an already running instance; if there is none,
            ' the exception goes to the Catch block before anything is written.
            SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

            ' In edit mode the first item of the assembly's selection set must be an occurrence.
            ' Its part file is opened, which makes the part the active document read below.
            If EditFlag = True Then
                SEAssemDoc = CType(SEApp.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)
                SeldocPart = CType(SEAssemDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                SEPartDoc = CType(SEApp.Documents.Open(SeldocPart), SolidEdge.Part.Interop.PartDocument)
            End If

            SEDoc = CType(SEApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)


            ' Reached when the active document is still an assembly. The Finally block still
            ' releases the references.
            If SEApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If

            UOMs = SEDoc.UnitsOfMeasure

            Properties = CType(SEDoc.Properties.Item(7), SolidEdge.Framework.Interop.Properties)

            ' An empty first value makes the whole table skipped. In edit mode the opened part is
            ' closed without saving and the assembly is reactivated first.
            If Properties.Item(1).Value = "" Then
                If EditFlag = True Then
                    Me.Focus()
                    SEPartDoc.Close(False)
                    SEAssemDoc.Activate()
                End If
                SEPartDoc = Nothing
                SEAssemDoc = Nothing
                SEDoc = Nothing
                SEApp = Nothing
                Exit Sub
            End If

            ' The row bound is saved before any growth so the Catch block can shrink lRows back to
            ' it.
            RowsUBound = UBound(lRows)
            ArrayIndex = UBound(lSubSection)
            lSubSection(ArrayIndex).SubSectionHeading = ""
            lSubSection(ArrayIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.MaterialSEyTable

            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            X = lRowsStartIndex
            'add row 
            X -= 1
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            ' The first four rows show the property names and raw values exactly as Solid Edge
            ' stores them.
            lRows(X).RowText = Properties.Item(1).Name
            lRows(X).RowValue = Properties.Item(1).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(2).Name
            lRows(X).RowValue = Properties.Item(2).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(3).Name
            lRows(X).RowValue = Properties.Item(3).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(4).Name
            lRows(X).RowValue = Properties.Item(4).Value

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = DensityCaption
            ' Density comes from the document's variable table, not the property set. Like the
            ' rows below, it is passed through FormatUnit with a unit type code so the text
            ' follows the document's unit settings.
            lRows(X).RowValue = Convert.ToString(UOMs.FormatUnit(16, Convert.ToDouble(SEDoc.Variables("PhysicalProperties_Density").Value)))

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(5).Name
            ' From here, row text is the property name and the value is formatted by FormatUnit,
            ' each with its own unit type code.
            lRows(X).RowValue = UOMs.FormatUnit(15, Properties.Item(5).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(6).Name
            lRows(X).RowValue = UOMs.FormatUnit(53, Properties.Item(6).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(7).Name
            lRows(X).RowValue = UOMs.FormatUnit(30, Properties.Item(7).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(8).Name
            lRows(X).RowValue = UOMs.FormatUnit(27, Properties.Item(8).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(9).Name
            lRows(X).RowValue = UOMs.FormatUnit(58, Properties.Item(9).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(10).Name
            lRows(X).RowValue = UOMs.FormatUnit(27, Properties.Item(10).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(11).Name
            lRows(X).RowValue = UOMs.FormatUnit(27, Properties.Item(11).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            'add row 
            X += 1
            lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
            lRows(X).RowText = Properties.Item(12).Name
            lRows(X).RowValue = UOMs.FormatUnit(58, Properties.Item(12).Value)

            ReDim Preserve lRows(UBound(lRows) + 1)

            ' Closes the temporarily opened part without saving and returns to the assembly, so
            ' the user's Solid Edge state is as before.
            If EditFlag = True Then
                Me.Focus()
                SEPartDoc.Close(False)
                SEAssemDoc.Activate()
            End If

            ' Thirteen rows were written, so this is lRowsStartIndex + 12. On the early exits and
            ' on failure, lRowsLastIndex is left unchanged.
            lRowsLastIndex = X

        Catch er As Exception
            ' Rollback: clears every row written from lRowsStartIndex, shrinks lRows to its saved
            ' bound, then clears the claimed subsection and trims lSubSection so that slot is
            ' again the blank last element.
            If ArrayIndex >= 0 Then
                ' Math.Min keeps the loop inside the array whatever X reached before the failure.
                For i As Integer = lRowsStartIndex To Math.Min(X, UBound(lRows))
                    lRows(i) = Nothing
                Next
                ReDim Preserve lRows(RowsUBound)
                lSubSection(ArrayIndex) = Nothing
                ReDim Preserve lSubSection(ArrayIndex)
            End If

        Finally
            ' Runs on every path, including both early exits, so no COM reference outlives the
            ' call.
            SEPartDoc = Nothing
            SEAssemDoc = Nothing
            SEDoc = Nothing
            SEApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Writes seven rows under a GuideInformationTable subsection. Each row pairs a guide frame
    ''' caption with the caption of the option currently held in SpurGear.Guide.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim X As Integer
        Dim ArrayIndex As Integer
        ArrayIndex = UBound(lSubSection)

        lSubSection(ArrayIndex).SubSectionHeading = ""

        lSubSection(ArrayIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.GuideInformationTable

        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        X = lRowsStartIndex

        'add row 
        X -= 1
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameTypeGear

        ' Only Independent maps to option 1, and every other gear type shows option 2.
        If SpurGear.Guide.GearType = SEERSpurGuide.SpurGearType.Independent Then
            lRows(X).RowValue = GuideOptionTypeGear_1
        Else
            lRows(X).RowValue = GuideOptionTypeGear_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameGeometryParam

        ' Three-way mapping: Diameter gives option 1, Teeth gives option 2, and any other value
        ' falls through to option 3.
        If SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.Diameter Then
            lRows(X).RowValue = GuideOptionGeometryParam_1
        ElseIf SpurGear.Guide.OutGeometricParameter = SEERSpurGuide.SpurOutputGeometricParameter.Teeth Then
            lRows(X).RowValue = GuideOptionGeometryParam_2
        Else
            lRows(X).RowValue = GuideOptionGeometryParam_3
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameStrengthCal

        ' Power gives option 1; anything else shows option 2.
        If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Power Then
            lRows(X).RowValue = GuideOptionStrengthCal_1
        Else
            lRows(X).RowValue = GuideOptionStrengthCal_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameLoadCal

        ' FindForce gives option 1 and FindPower gives option 2. Any remaining load calculation
        ' value gives option 3.
        If SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindForce Then
            lRows(X).RowValue = GuideOptionLoadCal_1
        ElseIf SpurGear.Guide.LoadCalculation = SEERSpurGuide.SpurLoadCalculation.FindPower Then
            lRows(X).RowValue = GuideOptionLoadCal_2
        Else
            lRows(X).RowValue = GuideOptionLoadCal_3
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameStrengthCal2

        ' Force gives option 1; any other second strength calculation shows option 2.
        If SpurGear.Guide.StrengthCalculation2 = SEERSpurGuide.SpurStrengthCalculation2.Force Then
            lRows(X).RowValue = GuideOptionStrengthCal2_1
        Else
            lRows(X).RowValue = GuideOptionStrengthCal2_2
        End If


        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = GuideFrameFacewidthValues

        ' NonStandard is option 1 here, so a standard face width shows option 2.
        If SpurGear.Guide.FaceWidthValues = SEERSpurGuide.SpurFaceWidthValues.NonStandard Then
            lRows(X).RowValue = GuideOptionFacewidthValues_1
        Else
            lRows(X).RowValue = GuideOptionFacewidthValues_2
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        'add row 
        X += 1

        lRows(X).SubSectionType = lSubSection(ArrayIndex).SubSectionType
        lRows(X).RowText = chkAssemblyRelationCaption

        ' Index 0 of strYesNo is shown for No and index 1 for any other relation value.
        If SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.No Then
            lRows(X).RowValue = strYesNo(0)
        Else
            lRows(X).RowValue = strYesNo(1)
        End If

        ReDim Preserve lRows(UBound(lRows) + 1)

        ' Seven rows were written, so this is lRowsStartIndex + 6.
        lRowsLastIndex = X
    End Sub

End Class
End Namespace
