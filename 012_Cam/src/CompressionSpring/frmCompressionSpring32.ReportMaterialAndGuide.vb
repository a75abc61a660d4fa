' Builds report content for the compression spring form by adding entries to two arrays owned by
' the caller: subsection descriptors, and rows tagged with their subsection's type. Each helper
' fills the empty last subsection slot and grows that array by one. It then writes rows from
' lRowsStartIndex onward, growing the row array by one after each row, and returns the last
' written index through lRowsLastIndex. Both arrays must therefore end in an empty slot, and a
' following helper can start one past the returned index. One helper reads material data from the
' spring object, one reads a part's properties from a running Solid Edge session, and one reads
' the guide settings and the form's constraint options.
Imports SEERCommon

Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

#Region "rtfReport Helper Methods"

    ''' <summary>
    ''' Adds a Material subsection with three rows: material name, modulus of elasticity and
    ''' density. A fourth row, tensile strength, is added only for music wire. For example, with
    ''' lRowsStartIndex 10 and the row array's upper bound at 10, rows 10 to 12 are written (10 to
    ''' 13 for music wire). lRowsLastIndex becomes 12 or 13, and the array ends with an empty slot
    ''' at 13 or 14.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERReportClass.SubSectionStructure,
                                               ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentRow As Integer
        Dim CurrentSubSection As Integer
        ' The current subsection is the array's last element, which the caller leaves empty.
        ' Growing the array afterwards keeps a fresh empty slot for the next helper.
        CurrentSubSection = UBound(lSubSection)
        lSubSection(CurrentSubSection).SubSectionHeading = ""
        lSubSection(CurrentSubSection).SubSectionType = SEERReportClass.SubSection.Material
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)
        ' Rows are written by index from the start position, but the array is grown from its upper
        ' bound. Each write lands in the slot the previous growth created only when the start
        ' equals that upper bound; a larger start indexes past the end.
        CurrentRow = lRowsStartIndex

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = MateriallblMaterial
        ' The material enum's integer value indexes ArrayMaterial directly, so the array's order
        ' has to follow the enum's values.
        lRows(CurrentRow).RowValue = ArrayMaterial(CInt(CompressionSpring.Material))
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = MaterialModulusOfElasticity
        lRows(CurrentRow).RowValue = CStr(CompressionSpring.ModulusOfElasticity)
        lRows(CurrentRow).RowUnit = MaterialModofElasticityUnit
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = MaterialDensity
        lRows(CurrentRow).RowValue = CStr(CompressionSpring.Density)
        lRows(CurrentRow).RowUnit = MaterialDensityUnit
        ReDim Preserve lRows(UBound(lRows) + 1)
        ' CurrentRow is advanced only inside this branch. Without music wire it still points at
        ' the density row when it is copied to lRowsLastIndex.
        If CompressionSpring.Material = SpringMaterial.MusicWire Then
            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = MaterialTensileStrength
            lRows(CurrentRow).RowValue = CStr(CompressionSpring.MaterialTensileStrength)
            lRows(CurrentRow).RowUnit = MaterialTensileStrengthUnit
            ReDim Preserve lRows(UBound(lRows) + 1)
        End If
        lRowsLastIndex = CurrentRow
    End Sub

    ''' <summary>
    ''' Adds an SMaterialFile subsection of thirteen rows from a Solid Edge document. Four rows show
    ''' property names with their raw values, one shows the density read from the document's
    ''' variables, and eight more show properties converted to numbers and formatted through the
    ''' document's units of measure. Nothing is added when the active document is an assembly or
    ''' when the first property's value is empty; in those cases lRowsLastIndex keeps the caller's
    ''' value.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialSE(ByRef lSubSection() As SEERReportClass.SubSectionStructure,
                                               ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentRow As Integer
        Dim CurrentSubSection As Integer
        Dim swEditApp As SolidEdge.Framework.Interop.Application
        Dim SW_Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim SW_UOM As SolidEdge.Framework.Interop.UnitsOfMeasure
        Dim SW_Props As SolidEdge.Framework.Interop.Properties
        Dim swAssembly As SolidEdge.Assembly.Interop.AssemblyDocument = Nothing
        Dim swCurrPart As SolidEdge.Part.Interop.PartDocument = Nothing

        ' Upper bounds on entry, kept so the Catch block can cut both arrays back to their
        ' original size.
        Dim lSubSectionLast As Integer = UBound(lSubSection)
        Dim lRowsLast As Integer = UBound(lRows)

        ' Any exception is swallowed, such as having no running session or a property value that
        ' CDbl cannot convert. The subsection and rows written before it are removed from the
        ' arrays again, and lRowsLastIndex is not set.
        Try
            ' GetObject without a path binds to the Solid Edge instance that is already running
            ' rather than starting a new one.
            swEditApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)

            If EditFlag Then
                swAssembly = CType(swEditApp.ActiveDocument, SolidEdge.Assembly.Interop.AssemblyDocument)
                Dim fname As String
                ' In edit mode the first item of the assembly's selection set is treated as an
                ' occurrence, and its file is opened as a part document. The properties below are
                ' read from whichever document is active afterwards.
                fname = CType(swAssembly.SelectSet.Item(1), SolidEdge.Assembly.Interop.Occurrence).OccurrenceFileName
                swCurrPart = CType(swEditApp.Documents.Open(fname), SolidEdge.Part.Interop.PartDocument)
            End If
            SW_Document = CType(swEditApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)

            ' If the active document is still an assembly, the method leaves before touching
            ' either array.
            If swEditApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                Exit Sub
            End If

            SW_UOM = SW_Document.UnitsOfMeasure()
            ' Items 1 to 12 of this property set are read by position, so each report row depends
            ' on the set keeping that order.
            SW_Props = CType(SW_Document.Properties.Item(7), SolidEdge.Framework.Interop.Properties)

            ' An empty first property value ends the method with no subsection or rows added.
            If SW_Props.Item(1).Value = "" Then
                SW_Document = Nothing
                swEditApp = Nothing
                Exit Sub
            End If

            CurrentSubSection = UBound(lSubSection)
            lSubSection(CurrentSubSection).SubSectionHeading = ""
            lSubSection(CurrentSubSection).SubSectionType = SEERReportClass.SubSection.SMaterialFile
            ReDim Preserve lSubSection(UBound(lSubSection) + 1)
            ' Starting one row early and incrementing before each write puts the first row at
            ' lRowsStartIndex, the same position the other helpers use.
            CurrentRow = lRowsStartIndex
            CurrentRow = CurrentRow - 1

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(1).Name)
            lRows(CurrentRow).RowValue = CStr(SW_Props.Item(1).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(2).Name)
            lRows(CurrentRow).RowValue = CStr(SW_Props.Item(2).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(3).Name)
            lRows(CurrentRow).RowValue = CStr(SW_Props.Item(3).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(4).Name)
            lRows(CurrentRow).RowValue = CStr(SW_Props.Item(4).Value)
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = DensityCaption
            ' Density is taken from the document variable rather than the property set, and is
            ' turned into text by FormatUnit with the unit type code shown.
            lRows(CurrentRow).RowValue = Convert.ToString(SW_UOM.FormatUnit(16, Convert.ToDouble(SW_Document.Variables("PhysicalProperties_Density").Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(5).Name)
            ' From here each value passes through CDbl before FormatUnit, each with its own unit
            ' type code. A value that cannot be converted raises an exception, and the Catch block
            ' undoes the whole subsection.
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(15, CDbl(SW_Props.Item(5).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(6).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(53, CDbl(SW_Props.Item(6).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(7).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(30, CDbl(SW_Props.Item(7).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(8).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(27, CDbl(SW_Props.Item(8).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(9).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(58, CDbl(SW_Props.Item(9).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(10).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(27, CDbl(SW_Props.Item(10).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(11).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(27, CDbl(SW_Props.Item(11).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            CurrentRow = CurrentRow + 1
            lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
            lRows(CurrentRow).RowText = CStr(SW_Props.Item(12).Name)
            lRows(CurrentRow).RowValue = CStr(SW_UOM.FormatUnit(58, CDbl(SW_Props.Item(12).Value)))
            ReDim Preserve lRows(UBound(lRows) + 1)

            ' In edit mode the form takes focus, the opened part is closed without saving and the
            ' assembly is activated again. Clearing swCurrPart stops the Finally block from
            ' closing the part a second time.
            If EditFlag = True Then
                Me.Focus()
                swCurrPart.Close(False)
                swCurrPart = Nothing
                swAssembly.Activate()
            End If

            ' Thirteen rows are written, so lRowsLastIndex is lRowsStartIndex plus 12; a start of
            ' 20 gives 32.
            lRowsLastIndex = CurrentRow
        Catch ex As Exception
            ' The subsection array grows before any row is written, so an unchanged subsection
            ' bound means nothing needs undoing. Otherwise both arrays are cut back to their entry
            ' size and the slot at each old upper bound is reset, which restores the empty
            ' trailing slot the caller expects.
            If UBound(lSubSection) > lSubSectionLast Then
                ReDim Preserve lSubSection(lSubSectionLast)
                lSubSection(lSubSectionLast) = Nothing
                ReDim Preserve lRows(lRowsLast)
                lRows(lRowsLast) = Nothing
            End If
        Finally
            ' Runs on every exit, including the Exit Sub paths inside Try: a part opened for editing
            ' and not yet closed is closed unsaved and the assembly is active again, and the COM
            ' references are always dropped here.
            If swCurrPart IsNot Nothing Then
                Try
                    swCurrPart.Close(False)
                    swAssembly.Activate()
                Catch
                End Try
            End If
            swCurrPart = Nothing
            swAssembly = Nothing
            SW_Document = Nothing
            swEditApp = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Adds a Guide subsection of eight rows. Six rows report guide choices stored on the spring,
    ''' and two report the diameter and deflection constraint options taken from the form's own
    ''' controls. With lRowsStartIndex 20, rows 20 to 27 are written and lRowsLastIndex becomes 27.
    ''' </summary>
    Private Sub InitializeReportFor_Guide(ByRef lSubSection() As SEERReportClass.SubSectionStructure,
                                          ByRef lRows() As SEERReportClass.RowStructure, ByVal lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim CurrentRow As Integer
        Dim CurrentSubSection As Integer
        CurrentSubSection = UBound(lSubSection)
        lSubSection(CurrentSubSection).SubSectionHeading = ""
        lSubSection(CurrentSubSection).SubSectionType = SEERReportClass.SubSection.Guide
        ReDim Preserve lSubSection(UBound(lSubSection) + 1)
        CurrentRow = lRowsStartIndex

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideFrameLoading
        ' Each enum-driven row maps a stored choice to a caption. A value that matches none of the
        ' branches leaves RowValue untouched.
        If CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.GroundLoading Then
            lRows(CurrentRow).RowValue = GuideOptionLoading_1
        ElseIf CompressionSpring.Guide.CompressionLoading = SEERCompressionGuide.SpingLoading.FatigueLoading Then
            lRows(CurrentRow).RowValue = GuideOptionLoading_2
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideChkBuckleCheck
        ' The buckle check setting's integer value indexes ArrayBuckleCheckGuide directly.
        lRows(CurrentRow).RowValue = ArrayBuckleCheckGuide(CInt(CompressionSpring.Guide.CompressionBuckleCheck))
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideFrameDesignCriteria
        If CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.DesignSpecification Then
            lRows(CurrentRow).RowValue = GuideOptionDesignCriteria_1
        ElseIf CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.SpringTesting Then
            lRows(CurrentRow).RowValue = GuideOptionDesignCriteria_2
        ElseIf CompressionSpring.Guide.CompressionDesignCriteria = SEERCompressionGuide.SpingDesignCriteria.ForceAnalysis Then
            lRows(CurrentRow).RowValue = GuideOptionDesignCriteria_3
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideFrameDiameterInputs
        If CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.OutsideDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionDiameter_1
        ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.MeanDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionDiameter_2
        ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.InsideDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionDiameter_3
        ElseIf CompressionSpring.Guide.CompressionDiameterInputs = SEERCompressionGuide.DiameterInputs.LockedDiameterInputs Then
            ' For this setting and the next two, the locked state is reported as not applicable
            ' rather than as a choice.
            lRows(CurrentRow).RowValue = strNotApplicable
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideFrameSpringDimensions
        If CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.DesignDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionSpringDimensions_1
        ElseIf CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.FindMeanDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionSpringDimensions_2
        ElseIf CompressionSpring.Guide.CompressionSpringDimensions = SEERCompressionGuide.SpringDimensions.LockedSpringDimensions Then
            lRows(CurrentRow).RowValue = strNotApplicable
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = GuideFrameSpringCostraint
        If CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.DesignLoad Then
            lRows(CurrentRow).RowValue = GuideOptionSpringCostraint_1
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.SpringDiameter Then
            lRows(CurrentRow).RowValue = GuideOptionSpringCostraint_2
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.Deflection Then
            lRows(CurrentRow).RowValue = GuideOptionSpringCostraint_3
        ElseIf CompressionSpring.Guide.CompressionSpringConstraint = SEERCompressionGuide.SpringConstraint.LockedSpringConstraint Then
            lRows(CurrentRow).RowValue = strNotApplicable
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        ' The last two rows use a group box caption as the label and the checked option button's
        ' text as the value. A disabled group is reported as not applicable, and an enabled group
        ' with neither option checked leaves the value untouched.
        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = frmdiameterConstraints.Text
        If frmdiameterConstraints.Enabled = False Then
            lRows(CurrentRow).RowValue = strNotApplicable
        Else
            If optionSpringDiameter_0.Checked Then
                lRows(CurrentRow).RowValue = optionSpringDiameter_0.Text
            ElseIf optionSpringDiameter_1.Checked Then
                lRows(CurrentRow).RowValue = optionSpringDiameter_1.Text
            End If
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)
        CurrentRow = CurrentRow + 1

        lRows(CurrentRow).SubSectionType = lSubSection(CurrentSubSection).SubSectionType
        lRows(CurrentRow).RowText = frmDefelctionConstraints.Text
        If frmDefelctionConstraints.Enabled = False Then
            lRows(CurrentRow).RowValue = strNotApplicable
        Else
            If optionDeflection_0.Checked Then
                lRows(CurrentRow).RowValue = optionDeflection_0.Text
            ElseIf optionDeflection_1.Checked Then
                lRows(CurrentRow).RowValue = optionDeflection_1.Text
            End If
        End If
        ReDim Preserve lRows(UBound(lRows) + 1)

        ' CurrentRow is not advanced after the last row, so it still indexes the deflection row.
        lRowsLastIndex = CurrentRow
    End Sub

#End Region

End Class
End Namespace
