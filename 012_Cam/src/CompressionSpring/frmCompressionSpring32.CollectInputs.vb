' Takes the value just edited in one of two grid controls, stores it on the form's
' CompressionSpring object and, for most fields, writes a normalized display string back into the
' same cell. Both handlers attach to the running Solid Edge application and use the active
' document's UnitsOfMeasure to parse and format lengths and loads; plain numbers go through
' regionalObj instead. The spring property that changes is chosen from a selector value that
' GetItem returns with the cell content. Both run under On Error Resume Next, so a failed attach
' or parse skips that statement and execution continues. Picking a spring dimension option
' rebuilds the input and result grids.
Option Strict Off
Option Explicit On

Imports CalculationEngine
Imports PriteRa

Namespace CompressionSpring
Partial Class frmCompressionSpring32
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Reads column 1 of the edited row. passItem receives the cell content, index the selector for
    ''' the Select Case, and itemData the position of the chosen entry when the cell holds a list.
    ''' </summary>
    Private Sub CollectSELInputs(ByVal hItem As Object, ByVal hColumn As Object)
        ' If Solid Edge is not running or ParseUnit rejects the text, the failing assignment is
        ' skipped and the spring property keeps its previous value.
        On Error Resume Next
        Dim Count As Short
        Dim wireDiaCount As Integer, dblTemp As Object, dblTemp1() As Object
        Dim addflag As Short
        Dim index As Object
        Dim itemData As Object
        Dim passItem, passIndex As Object
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        ' GetObject with no path attaches to an instance that is already running and does not
        ' start a new one.
        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        objDoc = CType(objApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        Me.SELInputs.SingleRowSelection = True
        Me.SELInputs.GetItem(hItem, 1, SELVColFmtMask.SELVColFmtCellItemType, passIndex, Nothing, passItem, Nothing, index, Nothing, Nothing, Nothing, Nothing, Nothing, itemData)
        ' The selector comes back as an Object, so it is converted through a string to an Int32.
        ' Values outside 1 to 12 change nothing.
        Select Case Convert.ToInt32(Convert.ToString(index))
            Case 1   'Wire Diameter in SEL
                ' Unit type 1 is used for every length field. passItem is indexed by itemData here
                ' because the wire diameter cell holds a list of sizes.
                Me.CompressionSpring.WireDia = objDoc.UnitsOfMeasure.ParseUnit(1, CStr(passItem(itemData)))
                ' When WireDiaComboFlag is 1, the list is rebuilt from the standard sizes and the
                ' edited value is looked up among them.
                If WireDiaComboFlag = 1 Then
                    ReDim dblTemp1(ArrayWireDiaSize)
                    For Count = 0 To ArrayWireDiaSize
                        dblTemp1(Count) = objDoc.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(Count), Me.CompressionSpring.UOM.LengthPrecision)
                        ' The match is made on formatted text, not on numbers. A value whose text
                        ' differs from what FormatUnit produces for a standard size will not
                        ' match, and it is appended as an extra entry.
                        If passItem(itemData) = dblTemp1(Count) Then
                            wireDiaCount = Count
                            addflag = 1
                        End If
                    Next Count
                    ' addflag is a Short, so False compares as 0, meaning no standard size
                    ' matched. The entered value is then added after all the standard sizes
                    ' in the rebuilt list and selected.
                    If addflag = False Then
                        ' Example: with ArrayWireDiaSize = 9, entries 0 to 9 keep the standard
                        ' sizes, entry 10 holds the entered value, and wireDiaCount becomes 10 so
                        ' that entry is selected.
                        ReDim Preserve dblTemp1(ArrayWireDiaSize + 1)
                        dblTemp1(ArrayWireDiaSize + 1) = objDoc.UnitsOfMeasure.FormatUnit(1, CompressionSpring.WireDia, Me.CompressionSpring.UOM.LengthPrecision)
                        wireDiaCount = ArrayWireDiaSize + 1
                    End If
                Else
                    ' In the other mode, the list is rebuilt from the standard sizes only, and the
                    ' selected position is taken directly from itemData.
                    ReDim dblTemp1(ArrayWireDiaSize)
                    For Count = 0 To ArrayWireDiaSize
                        dblTemp1(Count) = objDoc.UnitsOfMeasure.FormatUnit(1, ArrayWireDia(Count), Me.CompressionSpring.UOM.LengthPrecision)
                    Next Count
                    wireDiaCount = itemData
                End If

                ' Both calls write the rebuilt list and the selected position back to the cell.
                ' They differ only in the argument that is 2 or 3, chosen by WireDiaComboFlag.
                If WireDiaComboFlag = 0 Then
                    Me.SELInputs.SetItem(hItem, 1, 6149, 0, 0, dblTemp1, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 2, wireDiaCount, index)
                Else
                    Me.SELInputs.SetItem(hItem, 1, 6149, 0, 0, dblTemp1, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 3, wireDiaCount, index)
                End If
            Case 2 'Spring Index in SEL
                ' The current value is passed as text together with the entered text, and the
                ' result becomes the new property value. The cell is then refilled with that value
                ' formatted by regionalObj, not with the raw entry.
                Me.CompressionSpring.SpringIndex = regionalObj.Get_ValidLocalValue(CStr(Me.CompressionSpring.SpringIndex), Convert.ToString(passItem), "")
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, regionalObj.FormatNumber(Me.CompressionSpring.SpringIndex, ""), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 3 'Active Coils in SEL
                Me.CompressionSpring.ActiveCoils = regionalObj.Get_ValidLocalValue(CStr(Me.CompressionSpring.ActiveCoils), Convert.ToString(passItem), "")
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, regionalObj.FormatNumber(Me.CompressionSpring.ActiveCoils, ""), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 4 'Outside Diameter in SEL
                ' Cases 4 to 10 follow one pattern: parse the text as a length, format it back
                ' with the spring's LengthPrecision, and rewrite the cell so it shows the value as
                ' it was stored.
                Me.CompressionSpring.OutsideDiameter = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.OutsideDiameter, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 5 'Mean Diameter in SEL
                Me.CompressionSpring.MeanDiameter = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.MeanDiameter, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 6 'Inside Diameter in SEL
                Me.CompressionSpring.InsideDiameter = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.InsideDiameter, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 7 'Unloaded Length in SEL
                Me.CompressionSpring.UnloadedLength = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.UnloadedLength, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 8 'Length At Applied Load in SEL
                Me.CompressionSpring.LengthAtAppliedLoad = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.LengthAtAppliedLoad, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 9 'Length of Spring at Preload in SEL
                Me.CompressionSpring.LengthAtPreload = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.LengthAtPreload, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 10 'Required Compression in SEL
                Me.CompressionSpring.RequiredCompression = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.RequiredCompression, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 11   ' Preload in SEL
                ' Loads use unit type 26. Unlike the length cases, FormatUnit is called without a
                ' precision argument.
                Me.CompressionSpring.Preload = objDoc.UnitsOfMeasure.ParseUnit(26, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(26, Me.CompressionSpring.Preload)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
            Case 12   ' Applied Load in SEL
                Me.CompressionSpring.AppliedLoad = objDoc.UnitsOfMeasure.ParseUnit(26, Convert.ToString(passItem))
                dblTemp = objDoc.UnitsOfMeasure.FormatUnit(26, Me.CompressionSpring.AppliedLoad)
                Me.SELInputs.SetItem(hItem, 1, 5, 0, 0, dblTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, index)
        End Select
        ' These releases run even after an earlier error, because On Error Resume Next carries
        ' execution to the end of the method.
        objApp = Nothing
        objDoc = Nothing
        dblTemp = Nothing
        dblTemp1 = Nothing
        passItem = Nothing
        itemData = Nothing
        passIndex = Nothing
        index = Nothing
    End Sub

    ''' <summary>
    ''' Works the same way for the general-parameter grid. tdata receives the cell content, tflag
    ''' the selector and itemData the chosen list position. The selector is also written back as the
    ''' last SetItem argument.
    ''' </summary>
    Private Sub CollectSELGeneralParameters(ByVal hItem As Object, ByVal hColumn As Object)
        On Error Resume Next
        Dim tdata, tflag, tIndex As Object
        Dim itemData As Object, sTemp As Object
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        objApp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
        objDoc = CType(objApp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
        Me.SELGeneralParameters.SingleRowSelection = True
        Me.SELGeneralParameters.GetItem(hItem, 1, SELVColFmtMask.SELVColFmtCellItemType, tIndex, Nothing, tdata, Nothing, tflag, Nothing, Nothing, Nothing, Nothing, Nothing, itemData)
        Select Case Convert.ToInt32(Convert.ToString(tflag))
            Case 1
                Me.CompressionSpring.MinInsideDiameter = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(tdata))
                sTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.MinInsideDiameter, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, sTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, tflag)
            Case 2
                Me.CompressionSpring.MaxOutsideDiameter = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(tdata))
                sTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.MaxOutsideDiameter, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, sTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, tflag)
            Case 3  'Spring Dimension
                ' The dimension option is set before the three rebuild calls, so they run against
                ' the new selection. Because the input and result grids are rebuilt, the rows
                ' shown in them can change.
                Me.CompressionSpring.SelectAssemblyDimensionsInputs = CInt(Val(itemData))
                Call LetAddRowValues()
                Call buildSELInputs()
                Call buildSELResultDimensions()
            Case 4
                ' Deflection limits follow the same parse, format and rewrite pattern as the
                ' diameter limits in cases 1 and 2.
                Me.CompressionSpring.MinimumDeflection = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(tdata))
                sTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.MinimumDeflection, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, sTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, tflag)
            Case 5
                Me.CompressionSpring.MaximumDeflection = objDoc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(tdata))
                sTemp = objDoc.UnitsOfMeasure.FormatUnit(1, Me.CompressionSpring.MaximumDeflection, Me.CompressionSpring.UOM.LengthPrecision)
                Me.SELGeneralParameters.SetItem(hItem, 1, 5, 0, 0, sTemp, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, tflag)
            Case 6  'Spring Fatigue
                ' The list choice is stored as its position. Val returns 0 for text that is not
                ' numeric, so a missing itemData stores 0.
                Me.CompressionSpring.Fatigue = CInt(Val(itemData))
            Case 7
                ' As with wire diameter, tdata is indexed by itemData to get the chosen entry's
                ' text. This cell is not rewritten afterwards.
                Me.CompressionSpring.SaftyFactor = regionalObj.Get_ValidLocalValue(CStr(Me.CompressionSpring.SaftyFactor), Convert.ToString(tdata(itemData)), "")
            Case 8
                ' Coil direction, coiling process and spring ends store only the selected list
                ' position, not the entry's text.
                Me.CompressionSpring.CoilDirection = CInt(Val(itemData))
            Case 9
                Me.CompressionSpring.CoilingProcess = CInt(Val(itemData))
            Case 10
                Me.CompressionSpring.SpringEnds = CInt(Val(itemData))
        End Select
        objApp = Nothing
        objDoc = Nothing
        tdata = Nothing
        itemData = Nothing
        tIndex = Nothing
        tflag = Nothing
        sTemp = Nothing
    End Sub

End Class
End Namespace
