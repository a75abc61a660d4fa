' Fills two result lists on the bevel gear form: a strength table with P and G values in two
' columns, and a forces table with a single value column. Both methods attach to the running Solid
' Edge instance and use the active document's units service to format values, so a document must
' be open. Each method clears its list's columns, rebuilds the headers, clears the rows and then
' adds rows in a fixed order. Failures fall into a shared handler that shows one message, guarded
' by the InfinityResultPresent flag, and the Finally block always fits the columns.
Imports PriteRa

Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

    'Array with Safety factor and Strength check ("safe" or "not safe")

    Private Sub buildSEStrengthCheck()

        ' Holds the handle returned by each InsertItem call, which the following SetItem calls use
        ' to fill that row's value cells.
        Dim itmPos As Object
        Dim ColFormat As Integer
        Dim MissingType As Object = Nothing
        Dim SEapp As SolidEdge.Framework.Interop.Application = Nothing
        Dim SEdoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' get pointer to SolidEdge Application
        Try

            ' GetObject with no path attaches only to an already running instance and throws if
            ' there is none, so SEapp stays Nothing and the Catch block shows its message.
            SEapp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            SEdoc = CType(SEapp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            Dim ColWidth As Integer
            Dim ColPos As Integer
            Dim SSLanguage As String

            ' Columns are deleted first so that repeated calls rebuild the headers instead of
            ' adding more columns.
            SELStrengthCheck.DeleteAllColumns()

            ColWidth = SELStrengthCheckHeader1width
            ColPos = 0
            ColFormat = 8
            ' Column 0 receives the row label text passed to InsertItem, and columns 1 and 2
            ' receive the P and G values through SetItem.
            SELStrengthCheck.InsertColumn(ColPos, SELStrengthCheck_header1, 8198, ColWidth, 0, 0, 0, ColFormat, MissingType)

            ColWidth = SELStrengthCheckHeader2width
            ColPos = 1
            ColFormat = 8
            SELStrengthCheck.InsertColumn(ColPos, SELStrengthCheck_header2, 8198, ColWidth, 0, 0, 0, ColFormat, MissingType)

            ColWidth = SELStrengthCheckHeader3width
            ColPos = 2
            ColFormat = 8
            SELStrengthCheck.InsertColumn(ColPos, SELStrengthCheck_header3, 8198, ColWidth, 0, 0, 0, ColFormat, MissingType)

            ' Rows are cleared only after the columns are rebuilt, so the list is always refilled
            ' from empty.
            SELStrengthCheck.DeleteAllItems()

            SSLanguage = SELStrengthCheck_row1_unit

            ' Every row is inserted with the same arguments and then filled by two SetItem calls;
            ' the last SetItem argument counts up 1, 2, 3 and so on, once per row.
            itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            ' Allowable loads and the stress results below are all formatted with unit type 27, so
            ' they display in the same document unit.
            SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowableBendingLoadP), 0, 0, "", 0, 0, 0, 0, 1)
            SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowableBendingLoadG), 0, 0, "", 0, 0, 0, 0, 1)

            itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            ' Safety factors have no unit, so they are formatted by regionalObj instead, and any
            ' localised negative sign is turned back into a plain minus.
            SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorBendingP, "")), 0, 0, "", 0, 0, 0, 0, 2)
            SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorBendingG, "")), 0, 0, "", 0, 0, 0, 0, 2)

            ' Pitting rows appear only in Advanced mode, so a basic calculation shows just the two
            ' bending rows.
            If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then

                itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

                SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowablePittingLoadP), 0, 0, "", 0, 0, 0, 0, 3)
                SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.AllowablePittingLoadG), 0, 0, "", 0, 0, 0, 0, 3)

                itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

                SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorPittingP, "")), 0, 0, "", 0, 0, 0, 0, 4)
                SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(BevelGear.SafetyFactorPittingG, "")), 0, 0, "", 0, 0, 0, 0, 4)

            End If

            ' Stress rows need MaterialValues, and the contact stress row also needs Advanced
            ' mode; for example, basic mode alone gives 2 rows, Advanced alone gives 4,
            ' MaterialValues alone gives 3, and both together give 6. The row6 label is inserted
            ' before the row5 label.
            If BevelGear.Guide.StrengthCalculation2 = SEERBevelGuide.BevelStrengthCalculation2.MaterialValues Then

                itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

                SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.BendingStress1Result), 0, 0, "", 0, 0, 0, 0, 5)
                SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.BendingStress2Result), 0, 0, "", 0, 0, 0, 0, 5)

                If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced Then
                    itmPos = SELStrengthCheck.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELStrengthCheck_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

                    SELStrengthCheck.SetItem(itmPos, 1, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.ContactStress1Result), 0, 0, "", 0, 0, 0, 0, 6)
                    SELStrengthCheck.SetItem(itmPos, 2, 5, 0, 0, SEdoc.UnitsOfMeasure.FormatUnit(27, BevelGear.ContactStress2Result), 0, 0, "", 0, 0, 0, 0, 6)
                End If
            End If

            ' The StrengthCheck result picks entry 0 or entry 1 of ArrayStrengthCheck for the
            ' verdict text box.
            If BevelGear.StrengthCheck Then
                ' Calculation is within the criteria of the selected standard
                txtStrengthCheck.Text = ArrayStrengthCheck(0)
            Else
                txtStrengthCheck.Text = ArrayStrengthCheck(1)
            End If

        Catch ex As Exception
            ' The message appears only when there is no connection or Solid Edge alerts are on.
            ' The flag then blocks further messages, and nothing here clears it.
            If SEapp Is Nothing OrElse SEapp.DisplayAlerts = True Then
                If (InfinityResultPresent = False) Then
                    MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' This runs even after a failure, so a partly filled list is still fitted and set to
            ' single-row selection.
            SELStrengthCheck.BestFitAllColumns()
            SELStrengthCheck.SingleRowSelection = True
            SELStrengthCheck.SetDirtyCellFontType(1)
            ' The COM references are cleared on every exit path.
            SEapp = Nothing
            SEdoc = Nothing
            itmPos = Nothing
            MissingType = Nothing
        End Try

    End Sub

    ''' <summary>
    ''' Builds the forces list the same way as the strength list, but with two columns: the labels
    ''' and one value column.
    ''' </summary>
    Private Sub buildSEForces()

        Dim itmPos As Object
        Dim ColFormat As Integer
        Dim MissingType As Object = Nothing
        Dim SEapp As SolidEdge.Framework.Interop.Application = Nothing
        Dim SEdoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            SEapp = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            SEdoc = CType(SEapp.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            Dim ColWidth As Integer
            Dim ColPos As Integer

            SELForces.DeleteAllColumns()

            ' Column 1 (header + width)
            ColWidth = SELForcesHeader1width
            ColPos = 0
            ColFormat = 8
            SELForces.InsertColumn(ColPos, SELForces_header1, 8198, ColWidth, 0, 0, 0, ColFormat, MissingType)

            ' Column2 (header + width)
            ColWidth = SELForcesHeader2width
            ColPos = 1
            ColFormat = 8
            SELForces.InsertColumn(ColPos, SELForces_header2, 8198, ColWidth, 0, 0, 0, ColFormat, MissingType)

            SELForces.DeleteAllItems()

            itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            ' Forces use unit type 26, and these cells pass 13 and 8 where the strength list
            ' passes 5 and 0.
            SELForces.SetItem(itmPos, 1, 13, 8, 0, SEdoc.UnitsOfMeasure.FormatUnit(26, BevelGear.TangentialForce), 0, 0, "", 0, 0, 0, 0, 1)

            itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            SELForces.SetItem(itmPos, 1, 13, 8, 0, SEdoc.UnitsOfMeasure.FormatUnit(26, BevelGear.RadialForce), 0, 0, "", 0, 0, 0, 0, 2)

            itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            SELForces.SetItem(itmPos, 1, 13, 8, 0, SEdoc.UnitsOfMeasure.FormatUnit(26, BevelGear.AxialForce), 0, 0, "", 0, 0, 0, 0, 3)

            itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            SELForces.SetItem(itmPos, 1, 13, 8, 0, SEdoc.UnitsOfMeasure.FormatUnit(26, BevelGear.NormalForce), 0, 0, "", 0, 0, 0, 0, 4)

            itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

            ' Circumferential velocity uses unit type 37, and the formatted result is passed
            ' through Convert.ToString.
            SELForces.SetItem(itmPos, 1, 13, 8, 0, Convert.ToString(SEdoc.UnitsOfMeasure.FormatUnit(37, BevelGear.CircumferentialVelocity)), 0, 0, "", 0, 0, 0, 0, 5)

            ' The resonance speed row, in unit type 12, is added only in Advanced mode when
            ' stdChoosen is not 1, so the list has 5 or 6 rows.
            If BevelGear.Guide.StrengthCalculation = SEERBevelGuide.BevelStrengthCalulation.Advanced AndAlso stdChoosen <> 1 Then
                itmPos = SELForces.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SELForces_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)

                SELForces.SetItem(itmPos, 1, 13, 8, 0, Convert.ToString(SEdoc.UnitsOfMeasure.FormatUnit(12, BevelGear.ResonanceSpeed)), 0, 0, "", 0, 0, 0, 0, 6)
            End If

        Catch ex As Exception
            ' Uses the same once-only message rule as the strength list, with the same shared
            ' flag, so a failure in either method can stop messages from both.
            If SEapp Is Nothing OrElse SEapp.DisplayAlerts = True Then
                If (InfinityResultPresent = False) Then
                    MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            SELForces.BestFitAllColumns()
            SELForces.SingleRowSelection = True
            SELForces.SetDirtyCellFontType(1)
            SEapp = Nothing
            SEdoc = Nothing
            itmPos = Nothing
            MissingType = Nothing
        End Try

    End Sub

End Class
End Namespace
