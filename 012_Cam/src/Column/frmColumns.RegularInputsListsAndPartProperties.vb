Imports SolidEdge.Framework.Interop

Namespace Column
Partial Friend Class frmColumns
    Inherits System.Windows.Forms.Form

    ''' <summary>The column model shared by every frmColumns instance (the material dialog and CreatePart read it).</summary>
    Friend Shared Function ColumnsModel() As SEERColumns
        Return mColumns
    End Function

#Region "Modify the parameters in list ctrl (circular, hexagonal, square)"
    ''' <summary>
    ''' Handles an edit in the circular rows of SELColumnParameters. lParam is the row tag: tag 11
    ''' updates the outside diameter and tag 13 updates the inside diameter. The typed text is
    ''' parsed with the active document's units and passed, together with the current value, to the
    ''' matching check function. Whatever that function returns is stored, then formatted back into
    ''' the same cell.
    ''' </summary>
    Private Sub LetCircularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for circular sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        ' Any failure skips only the failing statement. If ParseUnit cannot read the text, the
        ' whole assignment is skipped, the property keeps its old value, and the next line writes
        ' that old value back into the cell.
        On Error Resume Next

        ' Attaches to the running Solid Edge. Its active document supplies the unit conversion in
        ' both directions between cell text and stored value.
        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 11
                mColumns.Sections.OutsideDiameter = CheckOutsideDiameter(mColumns.Sections.OutsideDiameter, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                ' The cell is rewritten from the stored value rather than the typed text. It
                ' therefore shows what was actually kept, in the document's display format.
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.OutsideDiameter)
            Case 13
                mColumns.Sections.InsideDiameter = CheckInsideDiameter(mColumns.Sections.InsideDiameter, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.InsideDiameter)
        End Select

        Dim LCol As Integer = 5

        ' Writes back to the same row. lParam is passed as the last argument, the same tag
        ' position InsertItem and SetItem use elsewhere in this form, so the row stays
        ' identifiable for the next edit.
        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Unlike the circular and square handlers, this one applies no check function. The parsed
    ''' height for tag 21 is stored as it is.
    ''' </summary>
    Private Sub LetHexagonalParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for hexagonal sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 21
                mColumns.Sections.Height = pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Height)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub

    ''' <summary>
    ''' Tag 31 updates the width and tag 33 updates the slot width. Each value passes through its
    ''' own check function with the old and new values, as in the circular handler.
    ''' </summary>
    Private Sub LetSquareParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object)

        'This procedure sets the column parameters and sections parameters for square sections.

        Dim iRetVal As Boolean
        Dim strNewCell As Object
        On Error Resume Next

        Dim pApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument = pApplication.ActiveDocument
        Select Case lParam
            Case 31
                mColumns.Sections.Width = CheckWidth_RS(mColumns.Sections.Width, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.Width)
            Case 33
                mColumns.Sections.SlotWidth = CheckCutoutWidth_RS(mColumns.Sections.SlotWidth, pDoc.UnitsOfMeasure.ParseUnit(1, CStr(strCell)))
                strNewCell = pDoc.UnitsOfMeasure.FormatUnit(1, mColumns.Sections.SlotWidth)
        End Select

        Dim LCol As Integer = 5

        iRetVal = SELColumnParameters.SetItem(hItem, hCol, LCol, 0, 0, strNewCell, 0, 0, "", 0, 0, 1, 0, lParam)
        pApplication = Nothing
        pDoc = Nothing
    End Sub
#End Region

#Region "Loads and result lists"
    ''' <summary>
    ''' Axial force (tag 1), end condition coefficient (2) and safety factor (3) as drop-down lists,
    ''' and for the material design criterion the modulus of elasticity (4).
    ''' </summary>
    Private Sub buildSELLoads()
        Dim Item As Object
        Dim RowData As Object = Nothing
        Dim CValue As Object
        Dim ListIndex As Integer
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument

        Try
            ' The list is rebuilt from scratch, so calling this again does not duplicate columns
            ' or rows.
            SELLoads.DeleteAllColumns()
            ' hCol is form-level and StartResultList overwrites it as well. hCol(2) therefore
            ' refers to the value column of whichever list was built last, and SetItem calls that
            ' use it must follow that list's build directly.
            hCol(1) = SELLoads.InsertColumn(0, SELLoads_Heading1, 8198, SELLoads_Width1, 0, 0, 0, 8, RowData)
            hCol(2) = SELLoads.InsertColumn(1, SELLoads_Heading2, 8198, SELLoads_Width2, 0, 0, 0, 0, RowData)
            SELLoads.DeleteAllItems()

            CValue = activeDocmnt.UnitsOfMeasure.FormatUnit(26, mColumns.MaximumAxialForce)
            Item = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELLoads_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 1)
            ' A single displayed value, with mode argument 1. Rows 2 and 3 instead pass a whole
            ' array, mode 2 and a selected index.
            SELLoads.SetItem(Item, hCol(2), 6157, 0, 0, CValue, 0, 0, "", 0, 0, 1, 0, 1)

            ' If the stored coefficient is not among the list entries, entry 0 is preselected.
            ListIndex = IndexInList(CoefficientOfEndConditionArray, mColumns.CoefficientOfEndCondition)
            Item = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELLoads_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 2)
            SELLoads.SetItem(Item, hCol(2), 6157, 0, 0, CoefficientOfEndConditionArray, 0, 0, "", 0, 0, 2, ListIndex, 2)

            ListIndex = IndexInList(SafetyFactorArray, mColumns.SafetyFactor)
            Item = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELLoads_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 3)
            SELLoads.SetItem(Item, hCol(2), 6157, 0, 0, SafetyFactorArray, 0, 0, "", 0, 0, 2, ListIndex, 3)

            If mColumns.DesignCriteria = enumDesignCriteria.DesignStrength Then
                ' Multiplies by 1,000,000 before formatting, so a stored 0.07 is formatted as
                ' 70000.
                CValue = activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.MaterialModulusOfElasticity / 10 ^ -6)
                Item = SELLoads.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, SELLoads_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 4)
                SELLoads.SetItem(Item, hCol(2), 6157, 0, 0, CValue, 0, 0, "", 0, 0, 1, 0, 4)
            End If
        Catch ex As Exception
            ' GetObject and ActiveDocument run before the Try, so a missing Solid Edge throws to
            ' the caller. Errors inside the Try only show a message, and only when DisplayAlerts
            ' is on.
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' Finally also runs after a partial failure, so the list is sized and set to single
            ' selection even with rows missing.
            SELLoads.BestFitAllColumns()
            SELLoads.SingleRowSelection = True
            SELLoads.SetDirtyCellFontType(1)
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try
    End Sub

    ''' <summary>The position of a value in a drop-down list of numbers (0 when it is not there).</summary>
    Private Function IndexInList(ByVal List() As Object, ByVal Value As Double) As Integer
        Dim Curr As Integer
        ' Val reads only a period as the decimal point and stops at the first character it cannot
        ' use, so "0.7" gives 0.7 and "1,5" gives 1. The comparison is exact. An empty array skips
        ' the loop and returns 0.
        For Curr = 0 To UBound(List)
            If Val(CStr(List(Curr))) = Value Then Return Curr
        Next Curr
        Return 0
    End Function

    ''' <summary>Reduced length, area, least inertia, least radius of gyration and slenderness ratio.</summary>
    Private Sub buildSELSectionalProperties()
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument
        Try
            ' Clears the list and sets hCol, which AddResultRow needs for the value column.
            StartResultList(SELSectionalProperties, SELSectionalProperties_Heading1, SELSectionalProperties_Heading2, SELSectionalProperties_Width1, SELSectionalProperties_Width2)
            AddResultRow(SELSectionalProperties, SELSectionalProperties_Row1, activeDocmnt.UnitsOfMeasure.FormatUnit(1, mColumns.ReducedLength), 1)
            AddResultRow(SELSectionalProperties, SELSectionalProperties_Row2, activeDocmnt.UnitsOfMeasure.FormatUnit(13, mColumns.Sections.SectionArea), 2)
            ' Inertia and slenderness bypass the document's units. Inertia gets the fixed unit
            ' text appended, and slenderness, being a ratio, gets none.
            AddResultRow(SELSectionalProperties, SELSectionalProperties_Row3, regionalObj.FormatNumber(mColumns.LeastMomentOfInertia, "") & " " & strUnitMomentOfInertia, 3)
            AddResultRow(SELSectionalProperties, SELSectionalProperties_Row4, activeDocmnt.UnitsOfMeasure.FormatUnit(1, mColumns.LeastRadiusOfGyration), 4)
            AddResultRow(SELSectionalProperties, SELSectionalProperties_Row5, regionalObj.FormatNumber(mColumns.SlendernessRatio, ""), 5)
        Catch ex As Exception
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            SELSectionalProperties.BestFitAllColumns()
            SELSectionalProperties.SingleRowSelection = True
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Compressive stress, Rankine, Euler and Johnson critical stresses and the calculated safety
    ''' factor; for the material design criterion first the minimum yield strength needed.
    ''' </summary>
    Private Sub buildSELStrengthValidation()
        Dim oApplication As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim activeDocmnt As SolidEdgeDocument = oApplication.ActiveDocument
        Try
            StartResultList(SELStrengthValidation, SELStrengthValidation_Heading1, SELStrengthValidation_Heading2, SELStrengthValidation_Width1, SELStrengthValidation_Width2)
            If mColumns.DesignCriteria = enumDesignCriteria.DesignStrength Then
                ' Added first and tagged 6, so it stays distinct from the tags 1 to 5 of the rows
                ' that always appear.
                AddResultRow(SELStrengthValidation, SELStrengthValidation_Row6, activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.CalculatedMinimumMaterialYieldStrength), 6)
            End If
            AddResultRow(SELStrengthValidation, SELStrengthValidation_Row1, activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.PressureStress), 1)
            AddResultRow(SELStrengthValidation, SELStrengthValidation_Row2, activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.RankinCriticalStress), 2)
            AddResultRow(SELStrengthValidation, SELStrengthValidation_Row3, activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.EulerCriticalStress), 3)
            AddResultRow(SELStrengthValidation, SELStrengthValidation_Row4, activeDocmnt.UnitsOfMeasure.FormatUnit(27, mColumns.JohnsonCriticalStress), 4)
            ' Shown as a plain regional number because a safety factor has no unit.
            AddResultRow(SELStrengthValidation, SELStrengthValidation_Row5, regionalObj.FormatNumber(mColumns.CalculatedSafetyFacor, ""), 5)
        Catch ex As Exception
            If oApplication.DisplayAlerts Then
                MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            SELStrengthValidation.BestFitAllColumns()
            SELStrengthValidation.SingleRowSelection = True
            oApplication = Nothing
            activeDocmnt = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Shared setup for the result lists. It removes all columns and items, inserts the caption and
    ''' value columns, and stores their handles in hCol(1) and hCol(2).
    ''' </summary>
    Private Sub StartResultList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Heading1 As String, ByVal Heading2 As String, ByVal Width1 As Short, ByVal Width2 As Short)
        Dim RowData As Object = Nothing
        List.DeleteAllColumns()
        hCol(1) = List.InsertColumn(0, Heading1, 8198, Width1, 0, 0, 0, 8, RowData)
        hCol(2) = List.InsertColumn(1, Heading2, 8198, Width2, 0, 0, 0, 0, RowData)
        List.DeleteAllItems()
    End Sub

    ''' <summary>
    ''' Writes the value into hCol(2). It must therefore run after StartResultList for the same
    ''' list, or the value lands in the column of another list.
    ''' </summary>
    Private Sub AddResultRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Caption As String, ByVal Value As Object, ByVal Tag As Integer)
        Dim Item As Object
        Item = List.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertBeforeFirst, 1, Caption, 0, 0, 0, 0, "", 0, 0, 0, 0, Tag)
        List.SetItem(Item, hCol(2), 2061, 8, 0, Value, 0, 0, "", 0, 0, 0, 0, Tag)
    End Sub
#End Region

#Region "Part properties and last inputs"
    ''' <summary>
    ''' The inputs as one text: "SEERCO" and the standard, then the values separated by "#ER#" in
    ''' the order Separate_Data reads them.
    ''' </summary>
    Friend Shared Function concat_Data() As String
        Dim seerRegion As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        ' The order here fixes field positions 1 to 22: twelve section values, then ten load and
        ' material values. Separate_Data reads by the same positions with a bound of 22, so adding
        ' or moving a value means changing both places.
        Dim Values As New List(Of Object)
        With mColumns.Sections
            ' CInt of True is -1. Separate_Data turns any nonzero field back into True, so the
            ' hole flag round-trips.
            Values.AddRange(New Object() {CInt(.SectionType), CInt(.Hole), .ColumnLength, .Width, .Height, .SlotWidth, .SlotHeight,
                                          .FlangeThickness, .WebThickness, .OutsideDiameter, .InsideDiameter, .TopWidth})
        End With
        With mColumns
            Values.AddRange(New Object() {.MaximumAxialForce, .CoefficientOfEndCondition, .SafetyFactor, .DesignCriteria, MaterialIndex,
                                          .YieldStrength, .ModulusOfElasticity, .PoissonRatio, .SpecificMass, .MaterialModulusOfElasticity})
        End With
        ' The header carries StdChoosen, so with StdChoosen 1 the text starts "SEERCO1#ER#". A
        ' text saved under another standard fails the header check when read.
        concat_Data = "SEERCO" & CStr(StdChoosen)
        For Each Value As Object In Values
            ' Each value goes through CStr and the regional settings conversion. Separate_Data
            ' applies the opposite conversion before CDbl.
            concat_Data = concat_Data & "#ER#" & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Value))
        Next
    End Function

    ''' <summary>Reads inputs written by concat_Data; a text of another calculator or standard sets loadStatus 2.</summary>
    Private Sub Separate_Data(ByVal originalData As Object)
        ' A complete text splits into 23 fields: the header at index 0 and values at 1 to 22.
        ' Extra fields beyond index 22 are ignored.
        Dim Fields() As String = Split(CStr(originalData), "#ER#")
        Dim seerRegion As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        ' A short text or a wrong header returns with loadStatus 2 before anything in mColumns is
        ' changed.
        If UBound(Fields) < 22 OrElse Fields(0) <> "SEERCO" & CStr(StdChoosen) Then
            loadStatus = 2
            Exit Sub
        End If
        ' Index 0 is left unused so each slot matches its field position.
        Dim v(22) As Double
        For i As Integer = 1 To 22
            ' Every field is converted before any assignment. If CDbl fails on a field, mColumns
            ' is left as it was, and the exception goes to the caller; Get_SEProperties turns it
            ' into loadStatus 2.
            v(i) = CDbl(seerRegion.Convert_DecimalNumToLocalisedDecimalNum(Fields(i)))
        Next
        With mColumns.Sections
            .SectionType = CType(CInt(v(1)), ColumnSections.eSectionTpe)
            ' Any nonzero number, including the -1 written for True, means a hole.
            .Hole = (v(2) <> 0)
            .ColumnLength = v(3) : .Width = v(4) : .Height = v(5) : .SlotWidth = v(6) : .SlotHeight = v(7)
            .FlangeThickness = v(8) : .WebThickness = v(9) : .OutsideDiameter = v(10) : .InsideDiameter = v(11) : .TopWidth = v(12)
        End With
        With mColumns
            .MaximumAxialForce = v(13) : .CoefficientOfEndCondition = v(14) : .SafetyFactor = v(15) : .DesignCriteria = CShort(v(16))
            MaterialIndex = CInt(v(17))
            .YieldStrength = v(18) : .ModulusOfElasticity = v(19) : .PoissonRatio = v(20) : .SpecificMass = v(21)
            .MaterialModulusOfElasticity = v(22)
        End With
    End Sub

    ''' <summary>Reads the inputs from the SEER_Parameters property of the selected part occurrence.</summary>
    Private Sub Get_SEProperties()
        Try
            Dim seApp As SolidEdge.Framework.Interop.Application = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            Dim seSelectSet As SolidEdge.Framework.Interop.SelectSet = seApp.ActiveDocument.SelectSet
            ' Exactly one selected object is required. An empty or multiple selection is treated
            ' as nothing to load.
            If seSelectSet.Count <> 1 Then
                loadStatus = 2
                Exit Sub
            End If
            If seSelectSet.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
                loadStatus = 2
                Exit Sub
            End If
            ' Reads from the document of the selected occurrence, not the active document. A
            ' missing property throws and ends in the Catch with loadStatus 2.
            Separate_Data(seSelectSet.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value)
        Catch ex As Exception
            loadStatus = 2
        End Try
    End Sub
#End Region

End Class

''' <summary>The command numbers under which SEERIOProperties keeps the last inputs (Column is the 13th calculator).</summary>
Friend Enum enumCommands
    SEERFiveBarLink_Columns = 12
End Enum

''' <summary>Design criteria of the guide: 1 checks a column of a chosen material, 2 finds the strength a material needs.</summary>
Friend Enum enumDesignCriteria As Short
    CheckCalculation = 1
    ''' <summary>
    ''' concat_Data stores this value as a number inside part properties. Changing the numbers would
    ''' change how texts already saved in parts load.
    ''' </summary>
    DesignStrength = 2
End Enum

Module modSEProperties
    ''' <summary>
    ''' Writes the inputs into the SEER_Parameters property of the active (new or edited) part and
    ''' keeps them as the last inputs of this command.
    ''' </summary>
    Friend Sub Let_SEProperties()
        ' Built from the shared mColumns and the shared fields, so these must hold the final
        ' inputs before this call.
        Dim Data As String = frmColumns.concat_Data()
        ' Writes under the same name Get_SEProperties reads from a selected part's occurrence
        ' document.
        CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.Properties.Item(4).Add("SEER_Parameters", Data)
        ' The same text is also saved as the last inputs under command number 12.
        Call (New SEERCommon.SEERIOProperties).Save_LastCommand(Data, enumCommands.SEERFiveBarLink_Columns)
    End Sub
End Module
End Namespace
