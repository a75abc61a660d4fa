' Fills the two property lists on the spring dialog: SELInputs with the spring geometry and load
' inputs, and SELGeneralParameters with limits and option choices. Both methods attach to the
' running Solid Edge, use the active document's UnitsOfMeasure to format values, rebuild a label
' column and a value column, and add one row per value whose form flag is 0. Rows are either text
' cells built from CompressionSpring values or combo cells built from form arrays with a
' preselected index. With Option Strict Off, the Object-typed comparisons and array arguments
' below are resolved at run time.
Option Strict Off
Option Explicit On
Namespace CompressionSpring
Partial Friend Class frmCompressionSpring32
	Inherits System.Windows.Forms.Form
	
    '---------------------------

    Private Sub buildSELInputs()
        ' Holds the row handle that each InsertItem returns and that the following SetItem fills.
        Dim newItem As Object
        Dim m_lColumnType As Integer
        Dim myDefaultItem As Object
        ' Holds the index that each combo row preselects. Its initial 0 is what is used when no
        ' match is found.
        Dim SwError2 As Integer
        Dim ii As Short
        Dim lTempDefault() As Object
        ' Holds the formatted current wire diameter as an Object, so the equality test in the loop
        ' is late-bound.
        Dim i As Object
        Dim SolidEdgeFrameworkSupport_definst As SolidEdge.Framework.Interop.Application
        Dim SwDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' An empty path attaches to an already running instance. If none is running this
            ' throws before the reference is set, so the Catch below exits without a message.
            SolidEdgeFrameworkSupport_definst = GetObject(, "SolidEdge.Application")
            ' The active document's UnitsOfMeasure formats every length below. Without a document,
            ' the first FormatUnit call fails and control goes to the Catch.
            SwDocument = SolidEdgeFrameworkSupport_definst.ActiveDocument

            'This code populates the SEL

            SELInputs.DeleteAllColumns()

            m_lColumnType = 8

            ' Columns are deleted and re-inserted on every call, so repeated calls do not
            ' duplicate columns. myDefaultItem is never assigned and is passed as Nothing.
            SELInputs.InsertColumn(0, SELInputs_header1, 8198, SELInputsHeader1width, 0, 0, 0, m_lColumnType, myDefaultItem) ' item name column

            m_lColumnType = 0 ' string column
            SELInputs.InsertColumn(1, SELInputs_header2, 8198, SELInputsHeader2width, 0, 0, 0, m_lColumnType, myDefaultItem) ' item name column

            'Deletes the old information
            SELInputs.DeleteAllItems()

            'Array for wire dia's
            ReDim lTempDefault(ArrayWireDiaSize)

            'Formatted value of the current wire dia
            i = SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.WireDia, CompressionSpring.UOM.LengthPrecision)

            ' lTempDefault was sized to ArrayWireDiaSize, so it has ArrayWireDiaSize + 1 slots and
            ' this loop fills each one.
            For ii = 0 To ArrayWireDiaSize
                ' The current diameter and each table entry are formatted with the same unit type
                ' and precision, so they are matched by their displayed text rather than by raw
                ' value.
                lTempDefault(ii) = SwDocument.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(ii), CompressionSpring.UOM.LengthPrecision)
                'Find wire dia index
                If i = lTempDefault(ii) Then
                    ' The loop does not exit early, so if rounding makes two entries display the
                    ' same text, the later index wins. If nothing matches, SwError2 stays 0 and
                    ' the combo shows the first entry.
                    SwError2 = ii
                End If
            Next ii


            'Adds the information
            'This is where you add items (i.e. features, options, etc.)
            If WireDiaFlag = 0 Then
                ' The row label comes from SELInputs_row1. The returned handle is needed by the
                ' SetItem call that puts the value in column 1.
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row1) 'First item on list
                m_lColumnType = 6157 'Combo box
                'Adds the Combo Box to the item
                If WireDiaComboFlag = 0 Then
                    ' The two calls differ only in the argument 2 or 3, chosen by
                    ' WireDiaComboFlag. The final 1 numbers the row, and the later rows use 2
                    ' through 12 in the same order as their labels.
                    SELInputs.SetItem(newItem, 1, m_lColumnType, 0, 0, lTempDefault, 0, 0, "", 0, 0, 2, SwError2, 1)
                Else
                    SELInputs.SetItem(newItem, 1, m_lColumnType, 0, 0, lTempDefault, 0, 0, "", 0, 0, 3, SwError2, 1)
                End If
            End If

            If SpringIndexFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row2)
                ' Spring index and active coils are formatted by regionalObj.FormatNumber, not by
                ' the document units, so no length precision applies to them.
                SELInputs.SetItem(newItem, 1, 5, 0, 0, regionalObj.FormatNumber(CompressionSpring.SpringIndex, ""), 0, 0, "", 0, 0, 0, 0, 2)
            End If
            If ActiveCoilFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row3)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, regionalObj.FormatNumber(CompressionSpring.ActiveCoils, ""), 0, 0, "", 0, 0, 0, 0, 3)
            End If
            If OutsideDiameterFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row4)
                ' The three diameters are passed through CStr before formatting. The other lengths
                ' are passed as they are and converted implicitly.
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CStr(CompressionSpring.OutsideDiameter), CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
            End If
            If MeanDiameterFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row5)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CStr(CompressionSpring.MeanDiameter), CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
            End If
            If InsideDiameterFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row6)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CStr(CompressionSpring.InsideDiameter), CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 6)
            End If
            If UnloadedLengthFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row7)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.UnloadedLength, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 7)
            End If
            If LengthAtAppliedLoadFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row8)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtAppliedLoad, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 8)
            End If
            If LengthAtPreloadFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row9)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.LengthAtPreload, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 9)
            End If
            If RequiredCompressionFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row10)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.RequiredCompression, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 10)
            End If
            If PreloadFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row11)
                ' Preload and applied load use unit type 26 and pass no precision argument, unlike
                ' every length row.
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(26, CompressionSpring.Preload), 0, 0, "", 0, 0, 0, 0, 11)
            End If
            If AppliedLoadFlag = 0 Then
                newItem = SELInputs.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELInputs_row12)
                SELInputs.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(26, CompressionSpring.AppliedLoad), 0, 0, "", 0, 0, 0, 0, 12)
            End If
        Catch ex As Exception
            ' The first failure abandons the rest of the build, and rows already added stay in the
            ' list. A message appears only when Solid Edge was reached and its DisplayAlerts is
            ' on.
            If SolidEdgeFrameworkSupport_definst IsNot Nothing AndAlso SolidEdgeFrameworkSupport_definst.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Text)
            End If
        Finally
            ' Runs after success or failure, so even a partially built list gets fitted columns,
            ' single-row selection and the dirty-cell font. The COM references are then dropped.
            SELInputs.BestFitAllColumns()
            SELInputs.SingleRowSelection = True
            SELInputs.SetDirtyCellFontType(1)
            SolidEdgeFrameworkSupport_definst = Nothing
            SwDocument = Nothing
            newItem = Nothing
            myDefaultItem = Nothing
            lTempDefault = Nothing
            i = Nothing
        End Try

    End Sub

    '---------------------------


    Private Sub buildSELGeneralParameters()
        Dim newItem As Object
        Dim m_lColumnType As Integer
        Dim myDefaultItem As Object
        Dim SwError2 As Integer
        ' Declared Double so that the safety factor can be compared directly against the
        ' ArraySafty entries further down.
        Dim ii As Double
        Dim ll() As Object
        Dim SolidEdgeFrameworkSupport_definst As SolidEdge.Framework.Interop.Application
        Dim SwDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            SolidEdgeFrameworkSupport_definst = GetObject(, "SolidEdge.Application")
            SwDocument = SolidEdgeFrameworkSupport_definst.ActiveDocument

            'This code populates the SEL

            SELGeneralParameters.DeleteAllColumns()

            m_lColumnType = 8

            SELGeneralParameters.InsertColumn(0, SELGeneralParameters_header1, 8198, SELGeneralParametersHeader1width, 0, 0, 0, m_lColumnType, myDefaultItem) ' item name column

            m_lColumnType = 0 ' string column
            SELGeneralParameters.InsertColumn(1, SELGeneralParameters_header2, 8198, SELGeneralParametersHeader2width, 0, 0, 0, m_lColumnType, myDefaultItem) ' item name column

            'Deletes the old information
            SELGeneralParameters.DeleteAllItems()

            ' Minimum inside and maximum outside diameter rows follow the same pattern as the
            ' geometry rows of SELInputs, with row numbers 1 and 2.
            If MinInsideDiameterFlag = 0 Then
                newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row1)
                SELGeneralParameters.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MinInsideDiameter, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 1)

            End If
            If MaxOutsideDiameterFlag = 0 Then
                newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row2)
                SELGeneralParameters.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MaxOutsideDiameter, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 2)
            End If
            If AssemblyDimensionsInputsFlag = 0 Then
                ' A flag of 0 offers the full ArrayAssemblyDimensionsInput list and a flag of 1
                ' offers only its first two entries. Any other value adds no row for this input.
                If ArrayAssemblyDimensionFlag = 0 Then
                    ' The stored selection is used as the combo index without a range check.
                    SwError2 = CompressionSpring.SelectAssemblyDimensionsInputs
                    newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row3)
                    m_lColumnType = 6157
                    SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ArrayAssemblyDimensionsInput, 0, 0, "", 0, 0, 2, SwError2, 3)
                ElseIf ArrayAssemblyDimensionFlag = 1 Then
                    ReDim ll(1)
                    Dim jj As Short
                    ' In the two-entry list, a stored index of 2 or more would point past the end,
                    ' so it falls back to 0. For example, stored 1 stays 1 and stored 3 becomes 0.
                    If CompressionSpring.SelectAssemblyDimensionsInputs < 2 Then
                        SwError2 = CompressionSpring.SelectAssemblyDimensionsInputs
                    Else
                        SwError2 = 0
                    End If

                    ' UBound(ll) is 1, so entries 0 and 1 are copied. ArrayAssemblyDimensionsInput
                    ' must therefore have at least two entries, or the index fails and control
                    ' goes to the Catch.
                    For jj = 0 To UBound(ll)
                        ll(jj) = ArrayAssemblyDimensionsInput(jj) 'copy the first two items into the reduced array
                    Next jj

                    newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row3)
                    m_lColumnType = 6157
                    SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ll, 0, 0, "", 0, 0, 2, SwError2, 3)
                End If
            End If
            If MinimumDeflectionFlag = 0 Then
                newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row4)
                SELGeneralParameters.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MinimumDeflection, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 4)
            End If
            If MaximumDeflectionFlag = 0 Then
                newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row5)
                SELGeneralParameters.SetItem(newItem, 1, 5, 0, 0, SwDocument.UnitsOfMeasure.FormatUnit(1, CompressionSpring.MaximumDeflection, CompressionSpring.UOM.LengthPrecision), 0, 0, "", 0, 0, 0, 0, 5)
            End If
            If FatigueFlag = 0 Then
                ' The stored fatigue value is used directly as the index into ArrayFatigue.
                SwError2 = CompressionSpring.Fatigue
                newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row6)
                m_lColumnType = 6157
                SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ArrayFatigue, 0, 0, "", 0, 0, 2, SwError2, 6)
            End If

            ' The safety factor row has no flag and is always added. The stored factor is matched
            ' by exact equality, and the first hit exits the loop. For example, a factor of 1.5
            ' against entries 1.2, 1.5 and 2 selects index 1, and no hit leaves index 0.
            ii = CompressionSpring.SaftyFactor
            SwError2 = 0
            For i As Short = 0 To UBound(ArraySafty)
                If ii = ArraySafty(i) Then
                    SwError2 = i
                    Exit For
                End If
            Next i

            newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row7)
            m_lColumnType = 6157
            SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ArraySafty, 0, 0, "", 0, 0, 2, SwError2, 7)


            ' The coil direction row is always added. When EditFlag is True, its SetItem passes 8
            ' as the fourth argument and 0 instead of 2 as the twelfth; every other combo row here
            ' uses 0 and 2.
            SwError2 = CompressionSpring.CoilDirection
            newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row8)
            m_lColumnType = 6157
            If EditFlag = True Then
                SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 8, 0, ArrayCoilDirection, 0, 0, "", 0, 0, 0, SwError2, 8)
            Else
                SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ArrayCoilDirection, 0, 0, "", 0, 0, 2, SwError2, 8)
            End If


            ' The coiling process row is always added, and the stored CoilingProcess value serves
            ' as the index into ArrayCoilingProcess.
            SwError2 = CompressionSpring.CoilingProcess
            newItem = SELGeneralParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVIA_SORTASCENDING, 1, SELGeneralParameters_row9)
            m_lColumnType = 6157
            SELGeneralParameters.SetItem(newItem, 1, m_lColumnType, 0, 0, ArrayCoilingProcess, 0, 0, "", 0, 0, 2, SwError2, 9)

        Catch ex As Exception
            ' As in buildSELInputs, a failure stops adding rows, and a message is shown only when
            ' Solid Edge is reachable with alerts enabled.
            If SolidEdgeFrameworkSupport_definst IsNot Nothing AndAlso SolidEdgeFrameworkSupport_definst.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Text)
            End If
        Finally
            ' Layout and selection settings are reapplied even after a failure. The loop variable
            ' i is scoped to its For block, so only ll and the COM references need clearing here.
            SELGeneralParameters.BestFitAllColumns()
            SELGeneralParameters.SingleRowSelection = True
            SELGeneralParameters.SetDirtyCellFontType(1)
            SolidEdgeFrameworkSupport_definst = Nothing
            SwDocument = Nothing
            newItem = Nothing
            myDefaultItem = Nothing
            ll = Nothing
        End Try
    End Sub

    '---------------------------

End Class
End Namespace
