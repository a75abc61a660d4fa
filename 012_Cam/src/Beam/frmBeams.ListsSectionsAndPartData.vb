Imports SolidEdge.Framework.Interop

Namespace Beam
Partial Friend Class frmBeams

    ''' <summary>The beam model shared by every frmBeams instance.</summary>
    Friend Shared Function BeamsModel() As SEERBeams
        Return mBeams
    End Function

#Region "Lists"
    ''' <summary>Clears a list and gives it the two columns (caption, value); returns the value column's handle.</summary>
    Private Function StartList(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Heading1 As String, ByVal Heading2 As String, ByVal Width1 As Short, ByVal Width2 As Short) As Object
        ' The list is rebuilt from nothing on every call. Its columns and rows are deleted first,
        ' so calling a build routine again replaces the list rather than adding to it.
        Dim RowData As Object = Nothing
        List.DeleteAllColumns()
        List.InsertColumn(0, Heading1, 8198, Width1, 0, 0, 0, 8, RowData)
        ' Only the second column's handle is returned. AddRow needs it to fill value cells, while
        ' captions go into the first column through InsertItem.
        StartList = List.InsertColumn(1, Heading2, 8198, Width2, 0, 0, 0, 0, RowData)
        List.DeleteAllItems()
    End Function

    ''' <summary>Adds a row with its caption and value (a Boolean as a check box); Tag is the number the DataChanged handlers select on.</summary>
    Private Sub AddRow(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal hValueCol As Object, ByVal Caption As String, ByVal Value As Object, ByVal Tag As Integer, Optional ByVal ReadOnlyRow As Boolean = False, Optional ByVal ListIndex As Integer = -1, Optional ByVal Style As Integer = 6157)
        ' Each row is appended at the end, so rows appear in the order AddRow is called. The same
        ' Tag is given to the caption and to the value cell.
        Dim Item As Object = List.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertLast, 1, Caption, 0, 0, 0, 0, "", 0, 0, 0, 0, Tag)
        ' Boolean values become a check box whose flag word joins 4 when the value is True with 8
        ' when the row is read-only. For example, True on a read-only row gives 12, and False on
        ' an editable row gives 0.
        If TypeOf Value Is Boolean Then
            List.SetItem(Item, hValueCol, 2061, If(Value, 4, 0) Or If(ReadOnlyRow, 8, 0), 0, 0, 0, 0, "", 0, 0, 10, 0, Tag)
        ElseIf ListIndex >= 0 Then
            List.SetItem(Item, hValueCol, Style, If(EditFlag Or ReadOnlyRow, 8, 0), 0, Value, 0, 0, "", 0, 0, 2, ListIndex, Tag)
        Else
            ' Plain text cells use the Style argument. Editable rows keep the default 6157, and
            ' the computed and result rows pass 2061 together with ReadOnlyRow True.
            List.SetItem(Item, hValueCol, Style, If(ReadOnlyRow, 8, 0), 0, Value, 0, 0, "", 0, 0, 1, 0, Tag)
        End If
    End Sub

    ''' <summary>
    ''' The section type (1), the length (2), the rows of the section's shape (numbered as in the
    ''' Let*Parameters routines) and the computed section properties.
    ''' </summary>
    Private Sub buildSELBeamParameters()
        ' GetObject with no path only attaches to a running Solid Edge. This call sits before the
        ' Try, so if no instance is running the error reaches the caller rather than the message
        ' box below.
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        ' Uom is late-bound. Every length below is formatted with the same first argument, 1, so
        ' this list and LetSize, which parses with ParseUnit(1, …), use the same units.
        Dim Uom As Object = oApp.ActiveDocument.UnitsOfMeasure
        Dim hCol As Object
        Try
            hCol = StartList(SELBeamParameters, SELBeamParameters_Heading1, SELBeamParameters_Heading2, SELBeamParameters_Width1, SELBeamParameters_Width2)
            With mBeams.Section1
                ' The section type's enum value is used directly as the selected index in
                ' SectionTypes, so the order of that list must follow the enum's numbering.
                AddRow(SELBeamParameters, hCol, SELBeamParameters_Row1, SectionTypes, 1, False, CInt(.SectionType))
                AddRow(SELBeamParameters, hCol, SELBeamParameters_Row2, Uom.FormatUnit(1, .SectionLength), 2)
                ' Only the shape's own rows are added. Their tags run in blocks of ten per shape
                ' (11–13, 21, 31–33, 41–45, 51–52, 61–63, 71 upward), and LetSize selects on these
                ' numbers.
                Select Case .SectionType
                    Case BeamSections.eSectionTpe.Circular
                        AddRow(SELBeamParameters, hCol, SELCircular_Row1, Uom.FormatUnit(1, .OutsideDiameter), 11)
                        AddRow(SELBeamParameters, hCol, SELBeamParameters_Hole, .Hole, 12)
                        ' The inside diameter row exists only while Hole is set, so tag 13 can be
                        ' edited only for a hollow circle. The square and rectangle slot rows
                        ' below follow the same rule.
                        If .Hole Then AddRow(SELBeamParameters, hCol, SELCircular_Row2, Uom.FormatUnit(1, .InsideDiameter), 13)
                    Case BeamSections.eSectionTpe.Hexagonal
                        AddRow(SELBeamParameters, hCol, SELHexagonal_Row1, Uom.FormatUnit(1, .Height), 21)
                    Case BeamSections.eSectionTpe.Square
                        AddRow(SELBeamParameters, hCol, SELSquare_Row1, Uom.FormatUnit(1, .Width), 31)
                        AddRow(SELBeamParameters, hCol, SELBeamParameters_Hole, .Hole, 32)
                        If .Hole Then AddRow(SELBeamParameters, hCol, SELSquare_Row2, Uom.FormatUnit(1, .SlotWidth), 33)
                    Case BeamSections.eSectionTpe.Rectangular
                        AddRow(SELBeamParameters, hCol, SELRectangular_Row1, Uom.FormatUnit(1, .Width), 41)
                        AddRow(SELBeamParameters, hCol, SELRectangular_Row2, Uom.FormatUnit(1, .Height), 42)
                        AddRow(SELBeamParameters, hCol, SELBeamParameters_Hole, .Hole, 43)
                        If .Hole Then
                            AddRow(SELBeamParameters, hCol, SELRectangular_Row3, Uom.FormatUnit(1, .SlotWidth), 44)
                            AddRow(SELBeamParameters, hCol, SELRectangular_Row4, Uom.FormatUnit(1, .SlotHeight), 45)
                        End If
                    Case BeamSections.eSectionTpe.Triangular
                        AddRow(SELBeamParameters, hCol, SELTriangular_Row1, Uom.FormatUnit(1, .Width), 51)
                        AddRow(SELBeamParameters, hCol, SELTriangular_Row2, Uom.FormatUnit(1, .Height), 52)
                    Case BeamSections.eSectionTpe.Trapezoidal
                        AddRow(SELBeamParameters, hCol, SELTrapezoidal_Row1, Uom.FormatUnit(1, .Width), 61)
                        AddRow(SELBeamParameters, hCol, SELTrapezoidal_Row2, Uom.FormatUnit(1, .TopWidth), 62)
                        AddRow(SELBeamParameters, hCol, SELTrapezoidal_Row3, Uom.FormatUnit(1, .Height), 63)
                    Case Else
                        ' I, L and C sections: flange width (71), height (72), for I the top flange
                        ' width (73), then flange and web thickness.
                        AddRow(SELBeamParameters, hCol, SEL_ILCBeam_Row1, Uom.FormatUnit(1, .Width), 71)
                        AddRow(SELBeamParameters, hCol, SEL_ILCBeam_Row2, Uom.FormatUnit(1, .Height), 72)
                        ' Next1 moves the flange and web thickness tags behind the extra top
                        ' flange row. An I-beam gets 74 and 75, while L and C sections get 73 and
                        ' 74.
                        Dim Next1 As Integer = 73
                        If .SectionType = BeamSections.eSectionTpe.I_Beam Then
                            AddRow(SELBeamParameters, hCol, strTopFlangeWidth, Uom.FormatUnit(1, .TopWidth), 73)
                            Next1 = 74
                        End If
                        AddRow(SELBeamParameters, hCol, SEL_ILCBeam_Row3, Uom.FormatUnit(1, .FlangeThickness), Next1)
                        AddRow(SELBeamParameters, hCol, SEL_ILCBeam_Row4, Uom.FormatUnit(1, .WebThickness), Next1 + 1)
                End Select
                ' The computed properties get tags 101–109 and are always read-only. The area goes
                ' through the document units, and the moments and moduli are regional-format
                ' numbers with a fixed unit label added.
                AddRow(SELBeamParameters, hCol, SELBeamParameters_SectionArea, Uom.FormatUnit(13, .SectionArea), 101, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_MomentOfInertiaXX, regionalObj.FormatNumber(.MomentOfInertia_XX, "") & " " & strUnitMomentOfInertia, 102, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_MomentOfInertiaYY, regionalObj.FormatNumber(.MomentOfInertia_YY, "") & " " & strUnitMomentOfInertia, 103, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_CentreOfGravityXX, Uom.FormatUnit(1, .CentreOfGravity_XX), 104, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_CentreOfGravityYY, Uom.FormatUnit(1, .CentreOfGravity_YY), 105, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_BendingSectionModulusXX, regionalObj.FormatNumber(.BendingSectionModulus_XX, "") & " " & strUnitBendingSectionModulus, 106, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_BendingSectionModulusYY, regionalObj.FormatNumber(.BendingSectionModulus_YY, "") & " " & strUnitBendingSectionModulus, 107, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_TorsionalRigidityModulus, regionalObj.FormatNumber(.TorsionalRigidityModulus, "") & " " & strUnitTorsionRigidityModulus, 108, True, -1, 2061)
                AddRow(SELBeamParameters, hCol, SELBeamParameters_TorsionalSectionalModulus, regionalObj.FormatNumber(.TorsionalSectionalModulus, "") & " " & strUnitTorsionSectionModulus, 109, True, -1, 2061)
            End With
        Catch ex As Exception
            ' On failure, a message appears only while Solid Edge alerts are on. Either way the
            ' list keeps the rows added before the error.
            If oApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            ' Finally runs after success and after failure, so even a partly built list gets
            ' fitted columns and single-row selection.
            SELBeamParameters.BestFitAllColumns()
            SELBeamParameters.SingleRowSelection = True
            SELBeamParameters.SetDirtyCellFontType(1)
        End Try
    End Sub

    ''' <summary>The support chosen (1, a list of the supports), its distance (2), axially rigid (3) and fixed (4).</summary>
    Private Sub buildSELSupports(ByVal SupportNumber As Short)
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim Uom As Object = oApp.ActiveDocument.UnitsOfMeasure
        Try
            Dim hCol As Object = StartList(SELSupports, SELSupports_Heading1, SELSupports_Heading2, SELSupports_Width1, SELSupports_Width2)
            ' The chooser holds the numbers 1 to SupportCount as text. Two supports give {"1",
            ' "2"}. A count of 0 gives an empty array.
            Dim Numbers(mBeams.SupportCount - 1) As String
            For i As Integer = 1 To mBeams.SupportCount
                Numbers(i - 1) = CStr(i)
            Next
            ' Support numbers start at 1 and list indexes at 0, hence SupportNumber - 1. Support 2
            ' shows entry 1.
            AddRow(SELSupports, hCol, SELSupports_Row1, Numbers, 1, False, SupportNumber - 1)
            ' mBeams(SupportNumber) reads the support through the model's default indexer. An
            ' out-of-range number throws, and the Catch below handles it.
            AddRow(SELSupports, hCol, SELSupports_Row2, Uom.FormatUnit(1, mBeams(SupportNumber).SupportDistance), 2)
            ' While a support is fixed a click on axially rigid changes nothing: its check box is greyed.
            AddRow(SELSupports, hCol, SELSupports_Row3, mBeams(SupportNumber).AxiallyRigid, 3, mBeams(SupportNumber).Fixed OrElse mBeams(GetOtherSupportNumber(SupportNumber)).Fixed)
            AddRow(SELSupports, hCol, SELSupports_Row4, mBeams(SupportNumber).Fixed, 4)
        Catch ex As Exception
            If oApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            SELSupports.BestFitAllColumns()
            SELSupports.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>The load chosen (1, a list of the loads), its distance (2), radial forces (3, 4), bending moments (5, 6), axial force (7) and torque (8).</summary>
    Private Sub buildSELLoads(ByVal LoadNumber As Short)
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim Uom As Object = oApp.ActiveDocument.UnitsOfMeasure
        Try
            Dim hCol As Object = StartList(SELLoads, SELLoads_Heading1, SELLoads_Heading2, SELLoads_Width1, SELLoads_Width2)
            ' Built the same way as the support chooser, from LoadCount, with LoadNumber - 1 as
            ' the selected index.
            Dim Numbers(mBeams.LoadCount - 1) As String
            For i As Integer = 1 To mBeams.LoadCount
                Numbers(i - 1) = CStr(i)
            Next
            With mBeams.Loads(LoadNumber)
                AddRow(SELLoads, hCol, SELLoads_Row1, Numbers, 1, False, LoadNumber - 1)
                AddRow(SELLoads, hCol, SELLoads_Row2, Uom.FormatUnit(1, .LoadDistance), 2)
                AddRow(SELLoads, hCol, SELLoads_Row3, Uom.FormatUnit(26, .RadialForce_XYPlane), 3)
                AddRow(SELLoads, hCol, SELLoads_Row4, Uom.FormatUnit(26, .RadialForce_XZPlane), 4)
                ' Moments and torque are not passed through the document units. They are shown as
                ' the stored number, formatted by GetStringForDecimalNumber, followed by a fixed
                ' newton-metre label. Forces use FormatUnit with 26.
                AddRow(SELLoads, hCol, SELLoads_Row5, GetStringForDecimalNumber(CStr(.BendingMoment_XYPlane)) & " " & strUnitNewtonMetre, 5)
                AddRow(SELLoads, hCol, SELLoads_Row6, GetStringForDecimalNumber(CStr(.BendingMoment_XZPlane)) & " " & strUnitNewtonMetre, 6)
                AddRow(SELLoads, hCol, SELLoads_Row7, Uom.FormatUnit(26, .AxialForce), 7)
                AddRow(SELLoads, hCol, SELLoads_Row8, GetStringForDecimalNumber(CStr(.Torque)) & " " & strUnitNewtonMetre, 8)
            End With
        Catch ex As Exception
            If oApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            SELLoads.BestFitAllColumns()
            SELLoads.SingleRowSelection = True
        End Try
    End Sub

    ''' <summary>Reactions, moments and rotations at the supports and deflections at the loads, in one plane.</summary>
    Private Sub BuildResults(ByVal List As AxSELISTCTRLXLib.AxSEListCtrlX, ByVal Heading1 As String, ByVal Heading2 As String, ByVal XYPlane As Boolean)
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim Uom As Object = oApp.ActiveDocument.UnitsOfMeasure
        Try
            ' Both planes take their column widths from the XY width settings. Only the headings
            ' differ.
            Dim hCol As Object = StartList(List, Heading1, Heading2, SELResultsXYPlane_Width1, SELResultsXYPlane_Width2)
            Dim j As Short
            ' Tags in this list are the support number for reactions, 10 + j for moments, 20 + j
            ' for rotations, 30 + j for deflections and 50 for weight. With two supports and three
            ' loads: 1, 2, 21, 22, 31, 32, 33, 50, plus 11 or 12 for each fixed support.
            For j = 1 To mBeams.SupportCount
                AddRow(List, hCol, strReactionAtSupport & " " & j, Uom.FormatUnit(26, If(XYPlane, mBeams(j).Reaction_XYPlane, mBeams(j).Reaction_XZPlane)), j, True, -1, 2061)
            Next
            For j = 1 To mBeams.SupportCount
                ' A moment row appears only for a fixed support, so the number of rows depends on
                ' the supports' Fixed flags.
                If mBeams(j).Fixed Then AddRow(List, hCol, strMomentAtSuport & " " & j, GetStringForDecimalNumber(CStr(If(XYPlane, mBeams(j).Moment_XYPlane, mBeams(j).Moment_XZPlane))) & " " & strUnitNewtonMetre, 10 + j, True, -1, 2061)
            Next
            For j = 1 To mBeams.SupportCount
                AddRow(List, hCol, strRotationAtSupport & " " & j, Uom.FormatUnit(2, If(XYPlane, mBeams(j).Rotation_XYPlane, mBeams(j).Rotation_XZPlane)), 20 + j, True, -1, 2061)
            Next
            For j = 1 To mBeams.LoadCount
                AddRow(List, hCol, strDeflectionArLoad & " " & j, Uom.FormatUnit(1, If(XYPlane, mBeams.Loads(j).Deflection_XYPlane, mBeams.Loads(j).Deflection_XZPlane)), 30 + j, True, -1, 2061)
            Next
            ' The beam weight belongs to no plane and is listed only once, in the XY list.
            If XYPlane Then AddRow(List, hCol, strBeamWeight, Uom.FormatUnit(3, mBeams.BeamWeight()), 50, True, -1, 2061)
        Catch ex As Exception
            If oApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            List.BestFitAllColumns()
            List.SingleRowSelection = True
        End Try
    End Sub

    Private Sub buildSELResultsXYPlane()
        BuildResults(SELResultXYPlane, SELResultsXYPlane_Heading1, SELResultsXYPlane_Heading2, True)
    End Sub

    Private Sub buildSELResultsXZPlane()
        BuildResults(SELResultXZPlane, SELResultsXZPlane_Heading1, SELResultsXZPlane_Heading2, False)
    End Sub
#End Region

#Region "Active support and load"
    ''' <summary>The support to show after one was added, removed or moved: the same number, at most the count.</summary>
    Private Function GetActiveSupportNumber(ByVal SupportNumber As Short) As Short
        ' Numbers below 1 become 1, and numbers above the count become the count. With three
        ' supports, 4 gives 3 and 0 gives 1. If the count is 0, any number of 1 or more gives 0.
        If SupportNumber < 1 Then Return 1
        Return Math.Min(SupportNumber, mBeams.SupportCount)
    End Function

    ''' <summary>The number of the other support of two (the same one when there is only one).</summary>
    Private Function GetOtherSupportNumber(ByVal SupportNumber As Short) As Short
        ' For two supports, 3 - n swaps the numbers: 1 gives 2 and 2 gives 1.
        If mBeams.SupportCount < 2 Then Return SupportNumber
        Return CShort(3 - SupportNumber)
    End Function

    ''' <summary>The load to show after one was added, removed or moved: the same number, at most the count.</summary>
    Private Function GetActiveLoadNumber(ByVal LoadNumber As Short) As Short
        ' Same clamping as for supports. With two loads, 5 gives 2.
        If LoadNumber < 1 Then Return 1
        Return Math.Min(LoadNumber, mBeams.LoadCount)
    End Function
#End Region

#Region "Section parameters (circular, hexagonal, square, rectangular, triangular, trapezoidal)"
    ''' <summary>Takes the edited size of row lParam through its check and writes it back formatted.</summary>
    Private Function LetSize(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        ' With On Error Resume Next, a failing step is skipped and the function goes on to the
        ' next line, so it still writes the cell back.
        On Error Resume Next
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument
        ' The cell text is read in the document's length units with the same unit argument that
        ' built the list.
        Dim NewValue As Double = doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell))
        Dim Shown As Double
        With mBeams.Section1
            ' The row's tag picks the property. Hollow sizes pass through the Check functions,
            ' which keep the old value when the new one breaks containment. For example, with
            ' outside 50 and inside 30 and a hole, typing 25 in row 11 leaves 50.
            Select Case lParam
                Case 11 : .OutsideDiameter = CheckOutsideDiameter(.OutsideDiameter, NewValue) : Shown = .OutsideDiameter
                Case 13 : .InsideDiameter = CheckInsideDiameter(.InsideDiameter, NewValue) : Shown = .InsideDiameter
                Case 21 : .Height = NewValue : Shown = .Height
                Case 31 : .Width = CheckWidth_RS(.Width, NewValue) : Shown = .Width
                ' For a square, only the slot width is stored. It is checked against Width, since
                ' the square has no separate height row.
                Case 33 : .SlotWidth = CheckCutoutWidth_RS(.SlotWidth, NewValue) : Shown = .SlotWidth
                Case 41 : .Width = CheckWidth_RS(.Width, NewValue) : Shown = .Width
                Case 42 : .Height = CheckHeight_RS(.Height, NewValue) : Shown = .Height
                Case 44 : .SlotWidth = CheckCutoutWidth_RS(.SlotWidth, NewValue) : Shown = .SlotWidth
                Case 45 : .SlotHeight = CheckCutoutHeight_RS(.SlotHeight, NewValue) : Shown = .SlotHeight
                Case 51, 61 : .Width = NewValue : Shown = .Width
                Case 52, 63 : .Height = NewValue : Shown = .Height
                Case 62 : .TopWidth = NewValue : Shown = .TopWidth
            End Select
        End With
        ' The cell is rewritten with the value actually kept, so a rejected entry shows the old
        ' size again. The result is SetItem's return value.
        LetSize = SELBeamParameters.SetItem(hItem, hCol, 5, 0, 0, doc.UnitsOfMeasure.FormatUnit(1, Shown), 0, 0, "", 0, 0, 1, 0, lParam)
    End Function

    ''' <summary>
    ''' All six shape routines forward to LetSize. The tag, not the routine called, decides which
    ''' size changes.
    ''' </summary>
    Private Function LetCircularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
    Private Function LetHexagonalParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
    Private Function LetSquareParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
    Private Function LetRectangularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
    Private Function LetTriangularParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
    Private Function LetTrapezoidalParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, ByVal strCell As Object) As Boolean
        Return LetSize(hItem, hCol, lParam, strCell)
    End Function
#End Region

#Region "Part properties and last inputs"
    ''' <summary>The inputs as one text: "SEERBE" and the standard, then the values separated by "#ER#".</summary>
    Friend Shared Function concat_Data() As String
        ' A separate regional object turns localised decimals into plain ones, so the text reads
        ' the same under any regional setting. Separate_Data converts it back with regionalObj.
        Dim seerRegion As New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
        Dim Values As New List(Of Object)
        With mBeams.Section1
            ' The field order here is the format. Separate_Data reads the values back in exactly
            ' this order, so a change in one routine needs the same change in the other.
            ' CInt(True) is -1, which is read back as nonzero.
            Values.AddRange(New Object() {CInt(.SectionType), CInt(.Hole), .SectionLength, .Width, .Height, .SlotWidth, .SlotHeight, .FlangeThickness, .WebThickness, .OutsideDiameter, .InsideDiameter, .TopWidth})
        End With
        ' The counts come before their entries so the reader knows how many entries follow. After
        ' 17 fixed values come three per support, then the load count, then seven per load.
        Values.AddRange(New Object() {MaterialIndex, mBeams.ModulusOfElasticity, mBeams.ModulusOfRigidity, mBeams.SpecificMass, mBeams.SupportCount})
        For i As Short = 1 To mBeams.SupportCount
            Values.AddRange(New Object() {mBeams(i).SupportDistance, CInt(mBeams(i).Fixed), CInt(mBeams(i).AxiallyRigid)})
        Next
        Values.Add(mBeams.LoadCount)
        For i As Short = 1 To mBeams.LoadCount
            With mBeams.Loads(i)
                Values.AddRange(New Object() {.LoadDistance, .RadialForce_XYPlane, .RadialForce_XZPlane, .BendingMoment_XYPlane, .BendingMoment_XZPlane, .AxialForce, .Torque})
            End With
        Next
        ' The header ties the text to this calculator and the chosen standard. With a standard of
        ' 2 the text begins "SEERBE2#ER#".
        concat_Data = "SEERBE" & CStr(StdChoosen)
        For Each Value As Object In Values
            concat_Data = concat_Data & "#ER#" & seerRegion.Convert_LocalisedDecimalNumToDecimalNum(CStr(Value))
        Next
    End Function

    ''' <summary>Reads inputs written by concat_Data; a text of another calculator or standard sets loadStatus 2.</summary>
    Private Sub Separate_Data(ByVal originalData As Object)
        Dim Fields() As String = Split(CStr(originalData), "#ER#")
        ' The text needs at least 19 fields: the header, the 17 fixed values up to the support
        ' count, and one more. A shorter text or a different header sets loadStatus 2 before
        ' anything in the model is changed.
        If UBound(Fields) < 18 OrElse Fields(0) <> "SEERBE" & CStr(StdChoosen) Then
            loadStatus = 2
            Exit Sub
        End If
        Dim k As Integer = 0
        ' Increment returns the increased k, so the first call reads Fields(1) and skips the
        ' header. The lambda shares k, and each call moves to the next field. Reading past the end
        ' throws, and nothing here catches it.
        Dim NextValue = Function() CDbl(regionalObj.Convert_DecimalNumToLocalisedDecimalNum(Fields(Threading.Interlocked.Increment(k))))
        With mBeams.Section1
            .SectionType = CType(CInt(NextValue()), BeamSections.eSectionTpe)
            ' Stored Booleans are -1 or 0, so any nonzero field means True.
            .Hole = (NextValue() <> 0)
            .SectionLength = NextValue() : .Width = NextValue() : .Height = NextValue() : .SlotWidth = NextValue() : .SlotHeight = NextValue()
            .FlangeThickness = NextValue() : .WebThickness = NextValue() : .OutsideDiameter = NextValue() : .InsideDiameter = NextValue() : .TopWidth = NextValue()
        End With
        MaterialIndex = CInt(NextValue())
        mBeams.ModulusOfElasticity = NextValue() : mBeams.ModulusOfRigidity = NextValue() : mBeams.SpecificMass = NextValue()
        ' The support count is assigned before the loop, which runs on the new count. The load
        ' count below is handled the same way.
        mBeams.SupportCount = CShort(NextValue())
        For i As Short = 1 To mBeams.SupportCount
            mBeams(i).SupportDistance = NextValue() : mBeams(i).Fixed = (NextValue() <> 0) : mBeams(i).AxiallyRigid = (NextValue() <> 0)
        Next
        mBeams.LoadCount = CShort(NextValue())
        For i As Short = 1 To mBeams.LoadCount
            With mBeams.Loads(i)
                .LoadDistance = NextValue() : .RadialForce_XYPlane = NextValue() : .RadialForce_XZPlane = NextValue()
                .BendingMoment_XYPlane = NextValue() : .BendingMoment_XZPlane = NextValue() : .AxialForce = NextValue() : .Torque = NextValue()
            End With
        Next
    End Sub

    ''' <summary>Reads the inputs from the SEER_Parameters property of the selected part occurrence.</summary>
    Private Sub Get_SEProperties()
        Try
            Dim seSelectSet As Object = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application).ActiveDocument.SelectSet
            ' Exactly one selected item is required. No selection or several selections set
            ' loadStatus 2.
            If seSelectSet.Count <> 1 Then
                loadStatus = 2
                Exit Sub
            End If
            ' Any missing link in this chain throws: no occurrence document, no Custom set, or no
            ' SEER_Parameters property. The Catch then sets loadStatus 2. If the text runs short
            ' partway through, the fields already read stay written to the model.
            Separate_Data(seSelectSet.Item(1).OccurrenceDocument.Properties("Custom")("SEER_Parameters").Value)
        Catch ex As Exception
            loadStatus = 2
        End Try
    End Sub

    ''' <summary>
    ''' Makes the beam part (new: from the section template of the column calculator's templates;
    ''' edit: the selected occurrence's part) with the section sizes and length in mm through 017,
    ''' writes SEER_Parameters and the last inputs, saves and closes it. Gives the part's file, or ""
    ''' when it was not made.
    ''' </summary>
    Private Function CreatePart() As String
        ' CreatePart has no handler, so failures in Solid Edge calls reach the caller.
        Dim oApp As SolidEdge.Framework.Interop.Application = GetObject(, "SolidEdge.Application")
        Dim Template As String = ""
        With mBeams.Section1
            Select Case .SectionType
                Case BeamSections.eSectionTpe.Circular : Template = If(.Hole, "SEER_CircularSection_WithHole.par", "SEER_CircularSection_WOHole.par")
                Case BeamSections.eSectionTpe.Hexagonal : Template = "SEER_HexagonalSection.par"
                Case BeamSections.eSectionTpe.Square, BeamSections.eSectionTpe.Rectangular : Template = If(.Hole, "SEER_SquaRectSection_Withhole.par", "SEER_SquaRectSection_withoutHole.par")
                Case BeamSections.eSectionTpe.Triangular : Template = "SEER_TriagularSection.par"
                Case BeamSections.eSectionTpe.Trapezoidal : Template = "SEER_TrapezoidalSection.par"
                Case BeamSections.eSectionTpe.I_Beam : Template = "SEER_ISection.par"
                Case BeamSections.eSectionTpe.L_Beam : Template = "SEER_LSection.par"
                Case BeamSections.eSectionTpe.C_Channel : Template = "SEER_CSection.par"
            End Select
        End With
        Dim Part As Object
        ' In edit mode, the part of the first selected occurrence is opened and reshaped instead
        ' of creating a new document.
        If EditFlag Then
            Part = oApp.Documents.Open(oApp.ActiveDocument.SelectSet.Item(1).OccurrenceFileName)
        Else
            ' A registry object of its own: the form's closing leaves the shared regObj Nothing.
            Part = oApp.Documents.Add("solidedge.partdocument", System.IO.Path.Combine(New SEERCommon.SEERRegistryClass("DTSEERV19").ReadRegistryKey(SEERCommon.SEERRegistryClass.RegistryKeyString.Template_Directory), Template))
        End If
        Dim Dims As New List(Of SEERModel.clsBeamColumnModel.dim_array)
        ' Values are multiplied by 1000 before being sent, so a stored 0.05 is sent as 50.
        Dim AddDim = Sub(Name As String, Value As Double) Dims.Add(New SEERModel.clsBeamColumnModel.dim_array With {.dim_name = Name, .dim_value = Value * 1000})
        With mBeams.Section1
            AddDim("Section_Length", .SectionLength)
            Select Case .SectionType
                Case BeamSections.eSectionTpe.Circular
                    AddDim("Outside_Diameter", .OutsideDiameter)
                    If .Hole Then AddDim("Inside_Diameter", .InsideDiameter)
                Case BeamSections.eSectionTpe.Hexagonal
                    AddDim("Height", .Height)
                Case BeamSections.eSectionTpe.Square, BeamSections.eSectionTpe.Rectangular
                    Dim Square As Boolean = (.SectionType = BeamSections.eSectionTpe.Square)
                    ' A square sends Width as both width and height, and SlotWidth for both cutout
                    ' sizes, so squares and rectangles share one template.
                    AddDim("Width", .Width) : AddDim("Height", If(Square, .Width, .Height))
                    ' In a one-line If, both colon-separated calls belong to Then, so neither
                    ' cutout size is sent without a hole.
                    If .Hole Then AddDim("Cut_Out_Width", .SlotWidth) : AddDim("Cut_Out_Height", If(Square, .SlotWidth, .SlotHeight))
                Case BeamSections.eSectionTpe.Triangular
                    AddDim("Width", .Width) : AddDim("Height", .Height)
                Case BeamSections.eSectionTpe.Trapezoidal
                    AddDim("Width", .Width) : AddDim("Top_Width", .TopWidth) : AddDim("Height", .Height)
                Case Else
                    AddDim("Flange_Width", .Width) : AddDim("Height", .Height)
                    If .SectionType = BeamSections.eSectionTpe.I_Beam Then AddDim("Top_Flange_Width", .TopWidth)
                    AddDim("Flange_Thickness", .FlangeThickness) : AddDim("Web_Thickness", .WebThickness)
            End Select
        End With
        ' A nonzero result means the model was not built. The part is then closed unsaved, and no
        ' property or last-input record is written.
        If New SEERModel.clsBeamColumnModel().RSE_CreateModel(Part.FullName, Dims.ToArray()) <> 0 Then
            MsgBox(strErrorInModelCreation, MsgBoxStyle.Information, ComponentTitle)
            Part.Close(False)
            Return ""
        End If
        Dim Data As String = concat_Data()
        ' This is the same text that Get_SEProperties later reads back by the name
        ' SEER_Parameters.
        Part.Properties.Item(4).Add("SEER_Parameters", Data)
        ' The same text is also stored as the last inputs.
        Call (New SEERCommon.SEERIOProperties).Save_LastCommand(Data, 11)
        oApp.DisplayAlerts = True
        Part.Save()
        ' A document that has no path was not saved to a file, so "" is returned for it as for a
        ' failed build.
        CreatePart = If(Part.Path = "", "", Part.FullName)
        ' The part is closed without saving again, since Save has already written it.
        Part.Close(False)
    End Function
#End Region

End Class
End Namespace
