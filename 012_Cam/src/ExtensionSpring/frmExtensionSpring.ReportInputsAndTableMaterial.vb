' Builds the input, general-parameter and material-table parts of the extension spring report by
' filling two caller-owned arrays: one of sub section headings and one of rows. Each method writes
' a heading into the last slot of the heading array and then grows that array by one, so a fresh
' empty slot always follows. Rows are added the same way, one ReDim Preserve per row, and the
' index of the last row written is returned through lRowsLastIndex. Values come from
' Me.ExtensionSpring, lengths and forces are formatted through the active Solid Edge document's
' units, and stored selections are turned into text by indexing lookup arrays. Most input rows
' appear only when the matching modIOVariables flag is zero.
Imports System.Linq
Imports System.Data.SqlClient
Imports SolidEdge.Constants
Imports PriteRa.ModGeometry
Imports SEERModel.OLD_ExtensionSpring
Imports SEERCommon
Imports SEERModel


Namespace ExtensionSpring
Partial Friend Class frmExtensionSpring
    Inherits System.Windows.Forms.Form






    ''' <summary>
    ''' Adds two sub sections, input dimensions and then general parameters, with their rows. The
    ''' counter starts one below lRowsStartIndex because each row step increments before writing.
    ''' For example, with lRowsStartIndex 5, only the wire diameter flag zero among the input flags
    ''' and every optional general flag nonzero, the rows land at 5 (wire diameter), 6, 7 and 8
    ''' (safety factor, coil direction, coiling process), and lRowsLastIndex becomes 8.
    ''' </summary>
    Private Sub InitializeReportFor_Inputs(ByRef lSubSection() As SEERReportClass.SubSectionStructure, ByRef lRows() As SEERReportClass.RowStructure, lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        'set the rows for input
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            Dim lLastSubSecitonIndex As Integer
            Dim lLastRowIndex As Integer

            ' This attaches to an already running Solid Edge instance. If none is running, or it
            ' has no active document, the exception is passed on to the caller and no sub section
            ' or row is added.
            doc = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument

            ' UBound points at the empty slot left by the previous grow, so the heading is written
            ' there before the array is enlarged.
            lLastSubSecitonIndex = UBound(lSubSection)
            lSubSection(lLastSubSecitonIndex).SubSectionHeading = Me.frmInputDimensions.Text
            lSubSection(lLastSubSecitonIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.InputSection
            ReDim Preserve lSubSection(UBound(lSubSection) + 1) 'increase the size to store one more sub section the heading

            'start reading the rows
            lLastRowIndex = lRowsStartIndex - 1 'one less from the start index, as we have passed a heading row (related to sub section heading) before we get to this method. see how we are calling it. the same is done in base class
            ' A flag of zero includes the row. Any other value skips it and leaves lLastRowIndex
            ' unchanged, so the next included row takes the same slot and the rows stay
            ' contiguous.
            If modIOVariables.WireDiaFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                ' Each row carries the type of the sub section being filled. Within these arrays,
                ' that type is the only tie between a row and its heading.
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row1
                ' The length is formatted in the document's distance units at the spring's length
                ' precision. RowUnit is not set for this row.
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.WireDia, Me.ExtensionSpring.UOM.LengthPrecision)
                ' Growing after every row keeps a slot free at the next index. Without it, the
                ' next write past the old upper bound would throw.
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If


            If modIOVariables.FreelengthFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row2
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.Freelength, Me.ExtensionSpring.UOM.LengthPrecision)
                ' This row and the spring index row clear RowUnit explicitly. The other rows leave
                ' RowUnit as the slot already held it.
                lRows(lLastRowIndex).RowUnit = ""
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If


            If modIOVariables.SpringIndexFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row3
                ' The spring index is a plain number, so it goes through regionalObj formatting
                ' rather than the document's unit system.
                lRows(lLastRowIndex).RowValue = modIOVariables.regionalObj.FormatNumber(Me.ExtensionSpring.SpringIndex, "")
                lRows(lLastRowIndex).RowUnit = ""
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If modIOVariables.OutsideDiameterFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row4
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.OutsideDiameter, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.MeanDiameterFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row5
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.MeanDiameter, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If modIOVariables.InsideDiameterFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row6
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.InsideDiameter, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.LengthAtAppliedLoadFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row7
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.LengthAtAppliedLoad, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If modIOVariables.LengthAtPreloadFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row8
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.LengthAtPreload, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.WorkingDeflectionFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row9
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.WorkingDeflection, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.MinimumForceFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row10
                ' Forces are formatted in force units with no precision argument, unlike the
                ' length rows.
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igForceUnits, Me.ExtensionSpring.MinimumForce)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.MaximumForceFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row11
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igForceUnits, Me.ExtensionSpring.MaximumForce)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.TotalCoilsFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1
                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

                lRows(lLastRowIndex).RowText = SELInputDimensions_row12
                ' Total coils is a count and uses the same regional number formatting as the
                ' spring index.
                lRows(lLastRowIndex).RowValue = modIOVariables.regionalObj.FormatNumber(Me.ExtensionSpring.TotalCoils, "")
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Switches to the general parameters heading. lLastSubSecitonIndex keeps pointing at
            ' this slot after the grow that follows, so every later row is tagged
            ' GeneralParameters.
            lLastSubSecitonIndex = UBound(lSubSection)
            lSubSection(lLastSubSecitonIndex).SubSectionHeading = Me.frmGeneralParameters.Text
            lSubSection(lLastSubSecitonIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.GeneralParameters
            ReDim Preserve lSubSection(UBound(lSubSection) + 1) 'increase the size to store one more sub section the heading


            ' The general parameter rows continue the same row counter. They follow straight after
            ' the last input row, with no gap for the new heading.
            If modIOVariables.MinInsideDiameterFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row1
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.MinInsideDiameter, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.MaxOutsideDiameterFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row2
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.MaxOutsideDiameter, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.AssemblyDimensionsInputsFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                ' The row text comes from the form's labels, and the value is the text of the
                ' chosen option rather than the stored number.
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row3
                ' The stored selection is used directly as an index into the lookup array. A value
                ' outside the array throws, and the exception is passed on to the caller.
                lRows(lLastRowIndex).RowValue = Me.ArrayAssemblyDimensionsInput(Me.ExtensionSpring.SelectAssemblyDimensionsInputs)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.MinimumDeflectionFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row4
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.MinimumDeflection, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            If modIOVariables.MaximumDeflectionFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row5
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.MaximumDeflection, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' Safety factor, coil direction and coiling process are added unconditionally. The
            ' method therefore always writes at least three rows, and lRowsLastIndex is never
            ' below lRowsStartIndex + 2.
            lLastRowIndex = lLastRowIndex + 1

            lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
            lRows(lLastRowIndex).RowText = SELGeneralParameters_row6
            ' The safety factor is assigned as stored, without unit or regional formatting.
            lRows(lLastRowIndex).RowValue = Me.ExtensionSpring.SaftyFactor
            ReDim Preserve lRows(UBound(lRows) + 1)


            lLastRowIndex = lLastRowIndex + 1

            lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
            lRows(lLastRowIndex).RowText = SELGeneralParameters_row7
            ' The coil direction value must be a valid index into ArrayCoilDirection. An
            ' out-of-range value ends the method early with an exception to the caller.
            lRows(lLastRowIndex).RowValue = Me.ArrayCoilDirection(Me.ExtensionSpring.CoilDirection)
            ' Coil direction follows the same grow-after-write step as the conditional rows.
            ReDim Preserve lRows(UBound(lRows) + 1)

            lLastRowIndex = lLastRowIndex + 1

            lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
            lRows(lLastRowIndex).RowText = SELGeneralParameters_row8
            ' CoilingProcess must lie within ArrayCoilingProcess. An out-of-range value throws and
            ' is passed on like the other lookups.
            lRows(lLastRowIndex).RowValue = Me.ArrayCoilingProcess(Me.ExtensionSpring.CoilingProcess)
            ReDim Preserve lRows(UBound(lRows) + 1)


            If modIOVariables.HookTypeFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row9
                ' The hook type text comes from the module-level array in modFillCombo, not from
                ' an array on the form.
                lRows(lLastRowIndex).RowValue = modFillCombo.ArrayHookType(Me.ExtensionSpring.HookType)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If

            If modIOVariables.HookHeightFlag = 0 Then
                lLastRowIndex = lLastRowIndex + 1

                lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType
                ' Hook height is the last optional row. When its flag is nonzero, the coiling
                ' process or hook type row is the final one.
                lRows(lLastRowIndex).RowText = SELGeneralParameters_row11
                lRows(lLastRowIndex).RowValue = doc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igDistanceUnits, Me.ExtensionSpring.HookHeight, Me.ExtensionSpring.UOM.LengthPrecision)
                ReDim Preserve lRows(UBound(lRows) + 1)
            End If
            ' This is reached only when every step succeeds. On an exception lRowsLastIndex is
            ' left untouched, while the ByRef arrays may already be grown and partly filled.
            lRowsLastIndex = lLastRowIndex
        Catch ex As Exception
            ' Rethrowing with a bare Throw keeps the original stack trace. The Finally block still
            ' runs first.
            Throw
        Finally
            ' Drops the COM document reference whether or not an exception occurred.
            doc = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Adds one material-table sub section and three or four rows. Unlike the input method, the
    ''' first row is written at lRowsStartIndex itself, before any increment. For example, with
    ''' start 20 and Material 0, rows 20 to 23 are written and lRowsLastIndex is 23. Any other
    ''' material writes rows 20 to 22 and returns 22. Nothing is caught here, so errors go straight
    ''' to the caller.
    ''' </summary>
    Private Sub InitializeReportFor_MaterialDT(ByRef lSubSection() As SEERCommon.SEERReportClass.SubSectionStructure, ByRef lRows() As SEERCommon.SEERReportClass.RowStructure, lRowsStartIndex As Integer, ByRef lRowsLastIndex As Integer)
        Dim lLastSubSecitonIndex As Integer
        Dim lLastRowIndex As Integer

        'set the sub section
        lLastSubSecitonIndex = UBound(lSubSection)
        lSubSection(lLastSubSecitonIndex).SubSectionHeading = "" 'Here Heading (ACTION IN THE BASE CLASS), (the DataGrid name) will be displayed (actual display name i s in the other overrided method). i.e heading is name of Material here
        lSubSection(lLastSubSecitonIndex).SubSectionType = SEERCommon.SEERReportClass.SubSection.MaterialTableData
        ReDim Preserve lSubSection(UBound(lSubSection) + 1) 'increase the size to store one more sub section the heading

        'set the rows for input
        lLastRowIndex = lRowsStartIndex

        ' The slot at lRowsStartIndex must already exist. Only the later rows rely on the grow
        ' that follows each write.
        lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

        lRows(lLastRowIndex).RowText = modIOVariables.MateriallblMaterial
        ' The material selection indexes ArrayMaterial for the displayed name. It also decides
        ' below whether the torsional stress row is added.
        lRows(lLastRowIndex).RowValue = Me.ArrayMaterial(Me.ExtensionSpring.Material)
        ReDim Preserve lRows(UBound(lRows) + 1)

        lLastRowIndex = lLastRowIndex + 1

        lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

        lRows(lLastRowIndex).RowText = modIOVariables.MaterialModulusOfElasticity
        ' Modulus of elasticity and density are stored as they are, with their unit text kept
        ' separately in RowUnit rather than formatted into the value.
        lRows(lLastRowIndex).RowValue = Me.ExtensionSpring.ModulusOfElasticity
        lRows(lLastRowIndex).RowUnit = modIOVariables.MaterialModOFElasticityUnit
        ReDim Preserve lRows(UBound(lRows) + 1)

        lLastRowIndex = lLastRowIndex + 1
        lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

        lRows(lLastRowIndex).RowText = modIOVariables.MaterialDensity
        lRows(lLastRowIndex).RowValue = Me.ExtensionSpring.Density
        lRows(lLastRowIndex).RowUnit = modIOVariables.MaterialDensityUnit
        ReDim Preserve lRows(UBound(lRows) + 1)


        ' The allowable torsional stress row appears only for material selection 0. Otherwise the
        ' material rows end at density.
        If Me.ExtensionSpring.Material = 0 Then
            lLastRowIndex = lLastRowIndex + 1

            lRows(lLastRowIndex).SubSectionType = lSubSection(lLastSubSecitonIndex).SubSectionType

            lRows(lLastRowIndex).RowText = modIOVariables.MaterialAllowTortionalStress
            lRows(lLastRowIndex).RowValue = Me.ExtensionSpring.AllowableTorsionalStress
            lRows(lLastRowIndex).RowUnit = modIOVariables.MaterialAllowTortionalStressUnit
            ReDim Preserve lRows(UBound(lRows) + 1)
        End If

        ' This is at least lRowsStartIndex + 2, because the name, modulus and density rows are
        ' always written.
        lRowsLastIndex = lLastRowIndex
    End Sub

End Class
End Namespace
