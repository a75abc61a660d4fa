Option Strict Off
Option Explicit On

Imports SEERCommon.SEERReportClass
Imports SolidEdge.Framework.Interop

Namespace BevelGear

Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

#Region "Report: host material and guide"
    ''' <summary>
    ''' The material of the part in the host (property set 7: four texts, the density variable and
    ''' eight values), as the spur gear report writes it. In edit mode the part of the first selected
    ''' occurrence is opened for it and closed again. Nothing is written when no material is set or
    ''' an assembly is the active document.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Int32, ByRef lRowsLastIndex As Int32)
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEDoc As SolidEdgeDocument
        Dim SEAssemDoc As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim SEPartDoc As SolidEdge.Part.Interop.PartDocument = Nothing
        ' The unit kind of FormatUnit for properties 5 to 12 of the material set.
        Dim UnitKinds() As Integer = {15, 53, 30, 27, 58, 27, 27, 58}
        Try
            ' If no Solid Edge instance is running, or any later step throws, the empty Catch ends
            ' the method quietly: lRowsLastIndex keeps the caller's value and any rows already
            ' added stay in place.
            SEApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            If EditFlag = True Then
                SEAssemDoc = CType(SEApp.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)
                ' Opening the part of the first selected occurrence makes it the active document,
                ' so the read that follows takes the material from that part and not from the
                ' assembly. The first selected item must be an occurrence.
                SEPartDoc = CType(SEApp.Documents.Open(CType(SEAssemDoc.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName), SolidEdge.Part.Interop.PartDocument)
            End If
            SEDoc = CType(SEApp.ActiveDocument, SolidEdgeDocument)
            ' Outside edit mode an active assembly has no material of its own, so the method
            ' returns before any slot or row is added.
            If SEApp.ActiveDocumentType = DocumentTypeConstants.igAssemblyDocument Then Exit Sub

            Dim UOMs As UnitsOfMeasure = SEDoc.UnitsOfMeasure
            Dim Props As Properties = CType(SEDoc.Properties.Item(7), Properties)
            ' An empty first property is taken to mean that no material is assigned.
            If Props.Item(1).Value = "" Then Exit Sub

            Dim indexI As Int32 = UBound(lSubSection)
            lSubSection(indexI).SubSectionHeading = ""
            lSubSection(indexI).SubSectionType = SubSection.MaterialSEyTable
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)

            ' The loop writes 13 rows, 12 properties plus the density row inserted before property
            ' 5. With lRowsStartIndex = 20, properties 1 to 4 fill rows 20 to 23, density fills
            ' row 24, and properties 5 to 12 fill rows 25 to 32.
            Dim q As Int32 = lRowsStartIndex - 1
            For n As Integer = 1 To 12
                If n = 5 Then
                    q = q + 1
                    lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
                    lRows(q).RowText = DensityCaption
                    ' Density is read from the document variables rather than the property set and
                    ' is formatted with unit kind 16.
                    lRows(q).RowValue = Convert.ToString(UOMs.FormatUnit(16, Convert.ToDouble(SEDoc.Variables("PhysicalProperties_Density").Value)))
                    ReDim Preserve lRows(UBound(lRows) + 1)
                End If
                q = q + 1
                lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
                lRows(q).RowText = Props.Item(n).Name
                If n <= 4 Then
                    lRows(q).RowValue = Props.Item(n).Value
                Else
                    ' n - 5 maps properties 5 to 12 onto UnitKinds indexes 0 to 7, so that array
                    ' needs exactly eight entries.
                    lRows(q).RowValue = UOMs.FormatUnit(UnitKinds(n - 5), Props.Item(n).Value)
                End If
                ReDim Preserve lRows(UBound(lRows) + 1)
            Next

            ' The part opened above is closed with False, so its changes are not saved. The
            ' assembly is then activated so that it is the active document again.
            If EditFlag = True Then
                Me.Focus()
                SEPartDoc.Close(False)
                SEAssemDoc.Activate()
            End If
            ' This line is reached only when all 13 rows were written.
            lRowsLastIndex = q
        Catch er As Exception
        End Try
    End Sub

    ''' <summary>One row per guide choice: strength calculation, its kind, load distribution correction, load calculation.</summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SubSectionStructure, ByRef lRows() As RowStructure, ByVal lRowsStartIndex As Int32, ByRef lRowsLastIndex As Int32)
        ' Uses the same spare-slot convention as the other subsections: the last element is filled
        ' and a new spare is appended.
        Dim indexI As Int32 = UBound(lSubSection)
        lSubSection(indexI).SubSectionHeading = ""
        lSubSection(indexI).SubSectionType = SubSection.GuideInformationTable
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)

        ' Texts and Values are paired by index, so a new guide choice needs an entry in both
        ' arrays at the same position.
        Dim Texts() As String = {GuideFrameStrengthCalculation, GuideFrameStrengthCalculation2, GuideFrameDistributionCorrection, GuideFrameLaodCalculation}
        ' Any setting that does not match a tested value falls through to the last option text.
        ' For example, a StrengthCalculation2 that is neither StrengthCheck nor MaterialValues
        ' shows GuideOptionStrengthCalculation2_3.
        Dim Values() As String = {
            If(BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Simple, GuideOptionStrengthCalculation_1, GuideOptionStrengthCalculation_2),
            If(BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.StrengthCheck, GuideOptionStrengthCalculation2_1,
               If(BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues, GuideOptionStrengthCalculation2_2, GuideOptionStrengthCalculation2_3)),
            If(BevelGear.Guide.DistributionCorrection = SEERBevelGuide.BevelDistributionCorrection.User, GuideOptionDistributionCorrection_1, GuideOptionDistributionCorrection_2),
            If(BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindTorque, GuideOptionLaodCalculation_1,
               If(BevelGear.Guide.LaodCalculation = SEERBevelGuide.BevelLoadCalculation.FindPower, GuideOptionLaodCalculation_2, GuideOptionLaodCalculation_3))}

        ' With lRowsStartIndex = 7, the four rows fill indexes 7 to 10.
        Dim q As Int32 = lRowsStartIndex - 1
        For n As Integer = 0 To Texts.Length - 1
            q = q + 1
            lRows(q).SubSectionType = lSubSection(indexI).SubSectionType
            lRows(q).RowText = Texts(n)
            lRows(q).RowValue = Values(n)
            ReDim Preserve lRows(UBound(lRows) + 1)
        Next
        lRowsLastIndex = q
    End Sub
#End Region

End Class

End Namespace
