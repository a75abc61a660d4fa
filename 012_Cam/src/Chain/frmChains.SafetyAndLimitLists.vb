' Fills two Solid Edge list controls on the chain form with results that have already been
' computed and stored in shared Chains members. One list holds safety coefficients, joint
' pressure, corrected power and correction factors; the other holds chain dimension limits. Each
' builder attaches to the running Solid Edge instance and takes the active document, whose
' units-of-measure object formats the values that carry units. It then clears and rebuilds two
' columns, inserting a label row and filling its value cell for each result. A failure shows one
' generic message, guarded by the shared InfinityResultPresent flag, and the columns are fitted
' whether or not the build succeeds.
Imports SEERModel
Imports SolidEdge.Framework.Interop

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

#Region " Declarations "

#End Region

#Region " SAFLIST "
    ''' <summary>
    ''' Rebuilds the safety and limit list: static and dynamic safety coefficients, optional joint
    ''' pressure rows, corrected power, and the multiple-strand and tooth correction factors, each
    ''' read from Chains when this runs.
    ''' </summary>
    Private Sub BuildSEList7()

        Dim App1 As SolidEdge.Framework.Interop.Application
        Dim dctDocument As SolidEdgeDocument
        Dim row1 As Object
        Dim vFormat As Object

        Try
            ' GetObject with an empty path attaches only to an already running Solid Edge
            ' instance. If none is running it throws, and control goes straight to the Catch
            ' block.
            App1 = GetObject(, "SolidEdge.Application")
            dctDocument = App1.ActiveDocument

            If Not IsNothing(dctDocument) Then dctDocument = App1.ActiveDocument

            '*** Delete all columns and items
            SEListControl7.DeleteAllColumns()

            ' Column 0 holds the row label and column 1 holds the formatted value. vFormat is
            ' never assigned, so Nothing is passed as the format argument.
            SEListControl7.InsertColumn(0, SEListControl7_header1, 8198, SEListControl7_Header1_width, 0, 0, 0, 8, vFormat)
            SEListControl7.InsertColumn(1, SEListControl7_header2, 8198, SEListControl7_Header2_width, 0, 0, 0, 8, vFormat)

            ' Both columns and items are cleared before rows are inserted, so calling this again
            ' replaces the list instead of adding duplicate rows.
            SEListControl7.DeleteAllItems()
            'SafteyFactor
            row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' SetItem writes the value into column 1 of the row just returned by InsertItem.
            ' Dimensionless numbers go through regional FormatNumber with an empty format string,
            ' then the localised negative sign is turned back into a plain minus.
            SEListControl7.SetItem(row1, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Chains.StaticSafetyCoefficientResult, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 1)

            row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl7.SetItem(row1, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Chains.DynamicSafetyCoefficientResult, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 2)


            'JointPressure
            If modIOVariables.StdChoosen = 2 Or modIOVariables.StdChoosen = 4 Then
                ' The two joint pressure rows are added only when StdChoosen is 2 or 4. Otherwise
                ' the list passes directly from the dynamic safety coefficient to corrected power.
                row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
                ' The unit type is passed as the bare integer 27. The document's unit settings
                ' decide which unit and text appear, so the display follows the user's Solid Edge
                ' units rather than a fixed unit.
                SEListControl7.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(27, Chains.CalJointPressureResult)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 3)
                row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
                SEListControl7.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(27, Chains.AllowableJointPressureResult)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 4)
            End If


            row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row8, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Corrected power is formatted through the document's units with type code 48, in the
            ' same way as joint pressure, and not with regional number formatting.
            SEListControl7.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(48, Chains.CorrectedPower)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)


            row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row9, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' Both correction factors are plain ratios, so they use regional number formatting
            ' like the safety coefficients.
            SEListControl7.SetItem(row1, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Chains.MultipleStrandFactor, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)

            row1 = SEListControl7.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl7_row10, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl7.SetItem(row1, 1, 5, 0, 0, modIOVariables.regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(modIOVariables.regionalObj.FormatNumber(Chains.ToothCorrectionFactor, ""))), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)

        Catch ex As Exception
            ' A message appears only when Solid Edge alerts are enabled and no earlier failure has
            ' set InfinityResultPresent. Setting the flag here means repeated failures in either
            ' builder produce a single message.
            If App1.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(modIOVariables.errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' Finally runs on success and failure, so the columns are fitted to whatever rows were
            ' added before an exception. Single-row selection is also re-applied each time.
            SEListControl7.BestFitAllColumns()
            SEListControl7.SingleRowSelection = True
            ' Clearing the local references drops this method's hold on the Solid Edge COM objects
            ' as soon as the list is built.
            App1 = Nothing
            dctDocument = Nothing
            row1 = Nothing
            vFormat = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the dimension list with nine rows: pitch, roller, plate, pin, bush and width
    ''' limits. Every value is a length, so all of them go through the document's distance
    ''' formatting.
    ''' </summary>
    Private Sub BuildSEList8()

        Dim App1 As SolidEdge.Framework.Interop.Application
        Dim dctDocument As SolidEdgeDocument
        Dim row1 As Object
        Dim vFormat As Object

        Try
            App1 = GetObject(, "SolidEdge.Application")
            dctDocument = App1.ActiveDocument

            If Not IsNothing(dctDocument) Then dctDocument = App1.ActiveDocument

            SEListControl8.DeleteAllColumns()

            ' The column layout matches the first list: the header and width members for column 0
            ' and column 1, with the same unexplained flag values.
            SEListControl8.InsertColumn(0, SEListControl8_header1, 8198, SEListControl8_Header1_width, 0, 0, 0, 8, vFormat)
            SEListControl8.InsertColumn(1, SEListControl8_header2, 8198, SEListControl8_Header2_width, 0, 0, 0, 8, vFormat)

            SEListControl8.DeleteAllItems()

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row1, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            ' igUnitDistance together with Chains.UOM.LengthPrecision makes all nine rows use the
            ' document's length unit and one shared precision. Changing that precision therefore
            ' changes every row of this list at once.
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.ChainPitchResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 1)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row2, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MinRollerDiameterResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 2)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row3, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MinWidthOverInnerPlateResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 3)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row4, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MaxBearingPinBodyDiaResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 4)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row5, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MinBushBoreResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 5)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row6, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MinChainPitchDepthResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 6)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row7, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MaxInnerPlateDepthResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 7)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row8, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MaxWidthOverInnerLinkResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 8)

            row1 = SEListControl8.InsertItem(0, CType(-65534, SELISTCTRLXLib.SELVInsertAfter), 1, SEListControl8_row9, 0, 0, 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 0)
            SEListControl8.SetItem(row1, 1, 5, 0, 0, Convert.ToString(dctDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, Chains.MinWidthBetweenOuterPlateResult, Chains.UOM.LengthPrecision)), 0, 0, "", Convert.ToUInt32(0), Convert.ToUInt32(0), 0, 0, 9)

        Catch ex As Exception

            ' This follows the same once-only alert rule as the first list. A failure in either
            ' builder sets the shared flag and silences the other builder's message.
            If App1.DisplayAlerts Then
                If InfinityResultPresent = False Then
                    MsgBox(modIOVariables.errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If
        Finally
            ' The Finally block fits the columns and resets selection mode even when the build
            ' fails partway through.
            SEListControl8.BestFitAllColumns()
            SEListControl8.SingleRowSelection = True
            App1 = Nothing
            dctDocument = Nothing
            row1 = Nothing
            vFormat = Nothing
        End Try

    End Sub
#End Region


End Class
End Namespace
