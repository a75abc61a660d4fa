' Fills the two result grids of the chain dialog: the 5th-tab list with one column per sprocket
' pair (transmission ratio, corrected and plain center distance) and the 6th-tab list with
' single-chain values (links, pitch length, power, forces, velocity). Each builder attaches to the
' running Solid Edge instance, uses the active document's UnitsOfMeasure to format quantities,
' then clears and rebuilds the columns and rows of its SEListControl. The rowDecision fields of
' the form (the …Col_1 to Col_3 fields, NumOfChainLinksResultRow, PowerInputRow) and the Chains
' values must be set before a builder runs, because they decide which rows and cells appear and
' what they show. Any failure is caught and reported with one generic message, and the shared
' InfinityResultPresent flag keeps both builders together from showing it more than once.
Option Strict Off
Option Explicit On
Imports System.Math
Imports Common
Imports modProgVariables
Imports modProgConstants
Imports modErrorMesages
Imports modIOVariables
Imports SEERModel

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    ' SEList layout variables. (Reading from language file).
    ' SEList 5 and 6 texts and width

    ' Variable to warn user when infinty result is present for at least one chain

    Private Sub BuildSEList5()
        ' Build the Result (5th tab) Seelist.
        Dim sSeparator As Object
        ' iFlags and iAlignment are reused for every InsertColumn and SetItem call; iAlignment is
        ' set again before each cell because the disabled and no-result branches change it.
        Dim iFlags As Integer, iAlignment As Integer
        ' Holds the row handle returned by InsertItem; SetItem addresses a cell by this handle
        ' plus a column number, so each cell write must come after the InsertItem of its own row.
        Dim lNewIndex As Object
        Dim docDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Try
            ' GetObject with no path attaches to an already running Solid Edge; if none is running
            ' it throws, the catch finds objApplication Nothing and shows no message, and the
            ' Finally block still runs on the emptied list.
            objApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            ' The document is needed only for UnitsOfMeasure.FormatUnit in the distance rows; if
            ' there is none, the first FormatUnit call throws and the rows already inserted stay
            ' in the list.
            docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            If (Not IsNothing(docDocument)) Then
                docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If


            ' Initialize columns

            ' Build header text.
            SEListControl5.DeleteAllColumns()
            ' Add header 1 = string variable (No distinguishing between different profile types)
            iAlignment = 8
            ' All columns of both lists use the same flag and alignment values; only the caption
            ' and width, taken from the language-file variables, differ per column.
            iFlags = 8198
            ' sSeparator is never assigned, so every InsertColumn call receives Nothing as its
            ' last argument.
            SEListControl5.InsertColumn(0, SEListControl5_header1, iFlags, SEListControl5_Header1_width, 0, 0, 0, iAlignment, sSeparator)

            ' Add header 2 = string variable (No distinguishing between different profile types)
            iAlignment = 8
            iFlags = 8198
            SEListControl5.InsertColumn(1, SEListControl5_header2, iFlags, SEListControl5_Header2_width, 0, 0, 0, iAlignment, sSeparator)

            ' Add Chain 1-3 to the list if number of sprockets input is greater than or equal to three
            If Chains.NumOfSprocketsInput >= 3 Then

                ' Add header 3 = string variable (No distinguishing between different profile types)
                iAlignment = 8
                ' The value columns follow the pairs written below: column 1 is sprocket pair 1-2,
                ' column 2 is pair 1-3 and column 3 is pair 2-3, so with fewer than three
                ' sprockets the header has only the label and 1-2 columns.
                iFlags = 8198
                SEListControl5.InsertColumn(2, SEListControl5_header3, iFlags, SEListControl5_Header3_width, 0, 0, 0, iAlignment, sSeparator)

                ' Add header 4 = string variable (No distinguishing between different profile types)
                iAlignment = 8
                iFlags = 8198
                SEListControl5.InsertColumn(3, SEListControl5_header4, iFlags, SEListControl5_Header4_width, 0, 0, 0, iAlignment, sSeparator)

            End If


            ' Build List
            SEListControl5.DeleteAllItems()

            ' Add row 1 - Transmission Ratio Result (Sprocket 1 - Sprocket 2)
            iAlignment = 5
            ' The ratio text goes through regionalObj.FormatNumber and then
            ' Convert_LocalisedNegativeSignToMinus, so it follows the regional number format but
            ' carries a plain minus sign. A decision other than the three cases handled here
            ' inserts no row, and the column 2 and 3 writes below use lNewIndex as it stands.
            Select Case TransmissionRatioResultCol_1
                Case rowDecision.Add
                    ' InsertItem puts the row caption in the label column; the value cell is then
                    ' written separately by SetItem on the returned handle.
                    lNewIndex = SEListControl5.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl5_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SEListControl5.SetItem(lNewIndex, 1, iAlignment, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.TransmissionRatioResult_1_2, "")), 0, 0, "", 0, 0, 0, 0, 1)
                Case rowDecision.AddButDisabled
                    iAlignment = 13
                    ' The disabled state gets alignment 13 and inserts the row as the Add case
                    ' does.
                    lNewIndex = SEListControl5.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl5_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SEListControl5.SetItem(lNewIndex, 1, iAlignment, 8, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.TransmissionRatioResult_1_2, "")), 0, 0, "", 0, 0, 0, 0, 1)
                Case rowDecision.AddButNoResult
                    ' AddButNoResult still inserts the labelled row but shows " - " in place of a
                    ' value, with alignment 9 and the same fourth argument 8 as the disabled case.
                    iAlignment = 9
                    lNewIndex = SEListControl5.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl5_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                    SEListControl5.SetItem(lNewIndex, 1, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
            End Select

            ' Continue adding more chains
            iAlignment = 5
            ' Column 2 writes into the row inserted above; unlike column 1, its disabled case
            ' shows an empty string instead of the 1-3 ratio.
            Select Case TransmissionRatioResultCol_2
                Case rowDecision.Add
                    SEListControl5.SetItem(lNewIndex, 2, iAlignment, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.TransmissionRatioResult_1_3, "")), 0, 0, "", 0, 0, 0, 0, 1)
                Case rowDecision.AddButDisabled
                    iAlignment = 8
                    SEListControl5.SetItem(lNewIndex, 2, iAlignment, 8, 0, "", 0, 0, "", 0, 0, 0, 0, 1)
                Case rowDecision.AddButNoResult
                    iAlignment = 9
                    SEListControl5.SetItem(lNewIndex, 2, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)
            End Select

            ' Column 3 of the ratio row is always filled with " - ", whatever the decisions, so no
            ' 2-3 ratio value is ever displayed.
            iAlignment = 9
            SEListControl5.SetItem(lNewIndex, 3, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 1)

            ' No need to add row to list if Adjust Center Distance is disabled for all chains
            If Not (CorrectedCenterDistanceResultCol_1 = rowDecision.DoNotAdd And CorrectedCenterDistanceResultCol_2 = rowDecision.DoNotAdd And CorrectedCenterDistanceResultCol_3 = rowDecision.DoNotAdd) Then

                ' Add row 2 - Corrected Center Distance Result (Sprocket 1 - Sprocket 2)
                lNewIndex = SEListControl5.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl5_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' The row is skipped only when all three corrected-distance decisions are
                ' DoNotAdd; for example DoNotAdd, DoNotAdd, Add still inserts it. Lengths are
                ' formatted by the document's FormatUnit with code 1 and
                ' Chains.UOM.LengthPrecision, not by regionalObj.
                iAlignment = 5
                ' Only Add and AddButNoResult are handled, so any other decision writes nothing to
                ' this cell.
                Select Case CorrectedCenterDistanceResultCol_1
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_1_2, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 1, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

                ' These overrides are stored back in the form fields and persist after the build.
                ' With only AdjustCenterDistance_1_3 set, column 2 shows the 1-3 value and column
                ' 3 " - "; when both flags are True the 2_3 block runs second and wins, giving " -
                ' " in column 2 and the 2-3 value in column 3. The row was already inserted from
                ' the earlier field values, so these changes do not affect that choice.
                If Chains.AdjustCenterDistance_1_3 Then
                    CorrectedCenterDistanceResultCol_2 = rowDecision.Add
                    CorrectedCenterDistanceResultCol_3 = rowDecision.AddButNoResult
                End If

                If Chains.AdjustCenterDistance_2_3 Then
                    CorrectedCenterDistanceResultCol_2 = rowDecision.AddButNoResult
                    CorrectedCenterDistanceResultCol_3 = rowDecision.Add
                End If

                iAlignment = 5
                Select Case CorrectedCenterDistanceResultCol_2
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 2, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_1_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 2, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

                iAlignment = 5
                Select Case CorrectedCenterDistanceResultCol_3
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 3, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CorrectedCenterDistanceResult_2_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 3, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

            End If

            ' No need to add row to list if Center Distance is disabled for all chains
            If Not (CenterDistanceResultCol_1 = rowDecision.DoNotAdd And CenterDistanceResultCol_2 = rowDecision.DoNotAdd And CenterDistanceResultCol_3 = rowDecision.DoNotAdd) Then

                ' Add row 3 - Center Distance Result (Sprocket 1 - Sprocket 2)
                lNewIndex = SEListControl5.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl5_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                ' Same pattern as the corrected-distance row but with no overrides: each column
                ' follows its own CenterDistanceResultCol decision and shows
                ' CenterDistanceResult_1_2, _1_3 or _2_3.
                iAlignment = 5
                Select Case CenterDistanceResultCol_1
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_1_2, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 1, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

                iAlignment = 5
                Select Case CenterDistanceResultCol_2
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 2, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_1_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 2, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

                iAlignment = 5
                Select Case CenterDistanceResultCol_3
                    Case rowDecision.Add
                        SEListControl5.SetItem(lNewIndex, 3, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.CenterDistanceResult_2_3, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 2)
                    Case rowDecision.AddButNoResult
                        iAlignment = 9
                        SEListControl5.SetItem(lNewIndex, 3, iAlignment, 8, 0, " - ", 0, 0, "", 0, 0, 0, 0, 2)
                End Select

            End If


        Catch excp As Exception
            ' The message appears only when Solid Edge was reached, its DisplayAlerts is on and
            ' InfinityResultPresent is still False; setting the flag stops both builders from
            ' showing it again, since neither resets it. The exception itself is discarded.
            If objApplication IsNot Nothing AndAlso objApplication.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Finally runs after success or failure, so the list is always fitted to its content
            ' and set to single-row selection even when only part of it was built.
            SEListControl5.BestFitAllColumns()
            SEListControl5.SingleRowSelection = True
            objApplication = Nothing
            docDocument = Nothing
            lNewIndex = Nothing
            sSeparator = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Builds a label-and-value list of single-chain results; unlike BuildSEList5 it has no
    ''' per-pair columns and no per-cell decisions, only two optional rows.
    ''' </summary>
    Private Sub BuildSEList6()
        ' Build the Result (6th tab) Seelist.
        Dim lNewIndex As Object
        Dim iFlags As Integer, iAlignment As Integer
        Dim sSeparator As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim docDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Attaches as BuildSEList5 does; every row after the optional first one formats
            ' through docDocument, so without a document the build stops at the pitch-length row.
            objApplication = CType(GetObject(, "SolidEdge.Application"), SolidEdge.Framework.Interop.Application)
            docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            If (Not IsNothing(docDocument)) Then
                docDocument = CType(objApplication.ActiveDocument, SolidEdge.Framework.Interop.SolidEdgeDocument)
            End If


            ' Initialize columns

            ' Build header text.
            SEListControl6.DeleteAllColumns()
            ' Add header 1 = string variable (No distinguishing between different profile types)
            iAlignment = 8
            ' Only two columns are created, so every SetItem below writes column 1.
            iFlags = 8198
            SEListControl6.InsertColumn(0, SEListControl6_header1, iFlags, SEListControl6_Header1_width, 0, 0, 0, iAlignment, sSeparator)

            ' Add header 2 = string variable (No distinguishing between different profile types)
            iAlignment = 8
            iFlags = 8198
            SEListControl6.InsertColumn(1, SEListControl6_header2, iFlags, SEListControl6_Header2_width, 0, 0, 0, iAlignment, sSeparator)

            ' Build List
            SEListControl6.DeleteAllItems()

            ' Add row 1 - Number of Chain Links Result
            If CInt(NumOfChainLinksResultRow) = 0 Then
                ' Row 1 is added only when NumOfChainLinksResultRow converts to 0 with CInt, which
                ' Option Strict Off allows for whatever type the field holds. The link count is
                ' formatted through regionalObj like the ratio in BuildSEList5.
                lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                iAlignment = 5
                SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(regionalObj.FormatNumber(Chains.NumOfChainLinksResult, "")), 0, 0, "", 0, 0, 0, 0, 1)
            End If

            ' Add row 7 - Pitch Length Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            ' Pitch length uses the same FormatUnit code 1 and LengthPrecision as the center
            ' distances.
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(1, Chains.PitchLengthResult, Chains.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 7)

            '++ Pitlength is added the list before the diagram power 
            '++ if diagram power is added at drop down PowerInputRow variable is set to "1" 
            '++ this mechanism is used to add Diagram power before power 
            '++ if not pitlanght row is added first. then the power would be added last.
            ' Add row 2 - Diagram Power Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            ' The power, force and velocity rows call FormatUnit without a precision argument;
            ' both power rows share code 48 and the three force rows share code 26.
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(48, Chains.DiagramPowerResult)), 0, 0, "", 0, 0, 0, 0, 2)

            ' Add row 8 - Power Result
            If PowerInputRow = rowDecision.DoNotAdd Then
                ' The power row is inserted only when PowerInputRow is DoNotAdd, so with both
                ' optional rows the list holds between six and eight rows.
                lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row8, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                iAlignment = 5
                SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(48, Chains.PowerResult)), 0, 0, "", 0, 0, 0, 0, 7)
            End If

            ' Add row 3 - Tractive Force Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(26, Chains.TractiveForceResult)), 0, 0, "", 0, 0, 0, 0, 3)

            ' Add row 4 - Centrifugal Force Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(26, Chains.CentrifugalForceResult)), 0, 0, "", 0, 0, 0, 0, 4)

            ' Add row 5 - Total Tractive Force Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(26, Chains.TotalTractiveForceResult)), 0, 0, "", 0, 0, 0, 0, 5)

            ' Add row 6 - Circumvelocity Result
            lNewIndex = SEListControl6.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SI_AFTER_ROOT, 1, SEListControl6_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            iAlignment = 5
            SEListControl6.SetItem(lNewIndex, 1, iAlignment, 0, 0, Convert.ToString(docDocument.UnitsOfMeasure.FormatUnit(37, Chains.CircumVelocityResult)), 0, 0, "", 0, 0, 0, 0, 6)


        Catch excp As Exception
            ' Shares the InfinityResultPresent guard with BuildSEList5, so failures in both lists
            ' during one refresh produce a single message.
            If objApplication IsNot Nothing AndAlso objApplication.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(errGeneric, MsgBoxStyle.Information, Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' As in BuildSEList5, the list is fitted and set to single-row selection whether the
            ' build finished or stopped at an exception.
            SEListControl6.BestFitAllColumns()
            SEListControl6.SingleRowSelection = True
            objApplication = Nothing
            docDocument = Nothing
            lNewIndex = Nothing
            sSeparator = Nothing
        End Try
    End Sub

End Class
End Namespace
