' Fills the form's two SEL list controls with editable parameter rows. Four builders append the
' rows for one shaft section's feature (ring groove, keyway, locknut or cone) to
' SELShaftParameters, while buildSupports clears SELSupports and rebuilds it for one support.
' Every method attaches to the running Solid Edge instance only to turn stored lengths into
' display strings through the active document's UnitsOfMeasure, using the shaft's LengthPrecision.
' Each method ends by best-fitting the columns, forcing single-row selection and setting the
' dirty-cell font, whether or not its rows were built. State is shared through the form-level hCol
' column handles, which buildSupports refills, and through the lTagForSupport flag, which
' buildSupports reads and moves from 1 to 2.
Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form

#Region "Local Constants"
    ' vbSELFontType
    Private Const SEDirtyFont = 1
#End Region


#Region "Local form variables"

#End Region

    ''' <summary>
    ''' Appends four rows for the section at mSectionNumber: length, groove width, groove diameter
    ''' and active length. It does not clear SELShaftParameters first, so calling it twice leaves
    ''' the rows listed twice.
    ''' </summary>
    Private Sub buildRingGrooveParameters(ByVal mSectionNumber As Short)

        Dim mItem As Object
        Dim mCol As Integer

        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' GetObject with an empty path binds to an already running instance rather than
            ' starting one. If none is running it throws, the Catch handles it, and no rows are
            ' added.
            mApp = CType(GetObject(, "SolidEdge.Application"),
                        SolidEdge.Framework.Interop.Application)

            mActiveDoc = mApp.ActiveDocument

            'SELShaftParameters --------------------------------
            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELRingGroove_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            ' Only this first ring-groove row passes 2053. Every other value row in this file
            ' passes 2061, so keep the two distinct when copying rows.
            mCol = 2053

            ' The value lands in the column whose handle is stored in hCol(2). Across the rows the
            ' trailing argument runs 4, 5, 6, 7, so a new row added at the end would continue that
            ' sequence.
            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).LengthN, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 4)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELRingGroove_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).GrooveWidth, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 5)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELRingGroove_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).GrooveDiameter, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 6)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELRingGroove_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).ActiveLength, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 7)

        Catch ex As Exception
            ' The failure is reported only when Solid Edge has alerts enabled; otherwise it is
            ' swallowed. Rows inserted before the failing call stay in the list either way.
            If mApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            ' Runs on both success and failure, so even a partly built list gets fitted columns
            ' and the dirty-cell font.
            Call SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            SELShaftParameters.SetDirtyCellFontType(SEDirtyFont)

            ' Drops the COM references obtained above so this method keeps no hold on the Solid
            ' Edge objects.
            mActiveDoc = Nothing
            mApp = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Appends the keyway rows for the section: width, depth, length and distance from edge. The
    ''' structure and trailing sequence 4 to 7 match the ring-groove builder, and this method also
    ''' appends without clearing.
    ''' </summary>
    Private Sub buildKeywayParameters(ByVal mSectionNumber As Short)

        Dim mItem As Object
        Dim mCol As Integer

        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            mApp = CType(GetObject(, "SolidEdge.Application"),
                        SolidEdge.Framework.Interop.Application)

            mActiveDoc = mApp.ActiveDocument

            'SELShaftParameters --------------------------------
            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELKeyway_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).KeywayWidth, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 4)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELKeyway_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).KeywayDepth, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 5)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELKeyway_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).KeywayLength, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 6)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELKeyway_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).DistanceFromEdge, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 7)

        Catch ex As Exception
            If mApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            Call SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            SELShaftParameters.SetDirtyCellFontType(SEDirtyFont)

            mActiveDoc = Nothing
            mApp = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Appends six locknut rows, so the trailing argument runs from 4 to 9. Besides its own values
    ''' it reuses the section's GrooveWidth, GrooveDepth, ActiveGrooveLength, Radius and
    ''' ActiveLength fields.
    ''' </summary>
    Private Sub buildLocknutParameters(ByVal mSectionNumber As Short)

        Dim mItem As Object
        Dim mCol As Integer

        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            mApp = CType(GetObject(, "SolidEdge.Application"),
                        SolidEdge.Framework.Interop.Application)

            mActiveDoc = mApp.ActiveDocument

            'SELShaftParameters --------------------------------
            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELLocknut_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).GrooveWidth, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 4)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELLocknut_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).GrooveDepth, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 5)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELLocknut_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).ActiveGrooveLength, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 6)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELLocknut_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).Radius, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 7)

            ' Rows five and six follow the same pattern as the first four; only the label
            ' constant, the section field and the trailing number change.
            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                        1, SELLocknut_Row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).ActiveLength, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 8)

            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                        1, SELLocknut_Row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                    mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).ThreadLength, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 9)

        Catch ex As Exception
            If mApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            Call SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            SELShaftParameters.SetDirtyCellFontType(SEDirtyFont)

            mActiveDoc = Nothing
            mApp = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' The cone needs just one editable row, SecondConeDiameter, with trailing argument 4. It
    ''' shares the same Catch and Finally handling as the other builders.
    ''' </summary>
    Private Sub buildConeParameters(ByVal mSectionNumber As Short)

        Dim mItem As Object
        Dim mCol As Integer

        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            mApp = CType(GetObject(, "SolidEdge.Application"),
                        SolidEdge.Framework.Interop.Application)

            mActiveDoc = mApp.ActiveDocument

            'SELShaftParameters --------------------------------
            mItem = SELShaftParameters.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                    1, SELCone_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELShaftParameters.SetItem(mItem, hCol(2), mCol, 0, 0,
                mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft(mSectionNumber).SecondConeDiameter, mShaft.UOM.LengthPrecision), 0, 0, "", 0, 0, 1, 0, 4)

        Catch ex As Exception
            If mApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            Call SELShaftParameters.BestFitAllColumns()
            SELShaftParameters.SingleRowSelection = True
            SELShaftParameters.SetDirtyCellFontType(SEDirtyFont)

            mActiveDoc = Nothing
            mApp = Nothing

        End Try

    End Sub
    ''' <summary>
    ''' Rebuilds SELSupports for the support numbered mSupportNumber. The rows are a drop-down of
    ''' support numbers, a drop-down of element numbers, the support distance and the AxiallyRigid
    ''' flag.
    ''' </summary>
    Private Sub buildSupports(ByVal mSupportNumber As Short)
        Dim mItem As Object
        Dim mCol As Integer

        Dim sTemp As Object
        Dim mCounter As Short
        Dim mIndex As Short

        Dim mApp As SolidEdge.Framework.Interop.Application
        Dim mActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            mApp = CType(GetObject(, "SolidEdge.Application"),
                        SolidEdge.Framework.Interop.Application)

            mActiveDoc = mApp.ActiveDocument

            'Clear SELSupports LIST CONTROL
            SELSupports.SingleRowSelection = True
            Call SELSupports.BestFitAllColumns()
            ' Deleting and re-inserting the columns means the handles stored in hCol(1) and
            ' hCol(2) are replaced. Those are the same array slots the section builders above
            ' write into.
            Call SELSupports.DeleteAllColumns()
            mCol = 8 'Qualifier
            hCol(1) = SELSupports.InsertColumn(0, SELSupports_Header1, 8198, SupportsHeader1_Width,
                                        0, 0, 0, mCol, Nothing)
            mCol = 0
            hCol(2) = SELSupports.InsertColumn(1, SELSupports_Header2, 8198, SupportsHeader2_Width,
                                        0, 0, 0, mCol, Nothing)
            mCol = 8

            ' Unlike the section builders, this method clears all items before adding rows, so
            ' repeated calls never stack up duplicate rows.
            Call SELSupports.DeleteAllItems()

            'Find the index number to send - switching shafts
            mIndex = 0
            ' With the flag at 1 the index stored earlier is reused as is. Any other value
            ' searches supportNumberArray for the position of mSupportNumber.
            If lTagForSupport = 1 Then 'Calling the routine from frmShaft.tmrWaitingForInput.Tick event 
                mIndex = mShaft.SelectedSupportIndex
            Else
                ' Entries are compared after Val, so with supportNumberArray = {"1","3","4"} and
                ' mSupportNumber 3 the loop stops at mCounter 1. If no entry matches, mIndex stays
                ' 0 and SelectedSupportIndex is left unchanged.
                For mCounter = 0 To mShaft.SupportCount - 1
                    If mSupportNumber = Val(supportNumberArray(mCounter)) Then
                        mIndex = mCounter
                        mShaft.SelectedSupportIndex = mIndex

                        Exit For
                    End If
                Next mCounter
            End If

            'SELSupports --------------------------------
            mItem = SELSupports.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                                        1, SELSupports_Row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 6157

            ' The whole supportNumberArray is passed as the cell's value, with mIndex as the entry
            ' to show selected. That is why mIndex must be a position in the array, not a support
            ' number.
            Call SELSupports.SetItem(mItem, hCol(2), mCol, 0, 0,
                supportNumberArray, 0, 0, "", 0, 0, 2, CInt(mIndex), 1)

            'Find the index number to send - switching shafts
            mIndex = 0
            ' This is the same choice as above, now for the element drop-down: either the stored
            ' SupportElementIndex is used, or the position is found by searching.
            If lTagForSupport = 1 Then 'Calling the routine from frmShaft.tmrWaitingForInput.Tick event 
                mIndex = mShaft.SupportElementIndex
                ' Moving the flag to 2 means only this one rebuild reuses the stored indexes.
                ' Later calls fall back to searching unless something sets the flag to 1 again.
                lTagForSupport = 2
            Else
                For mCounter = 0 To mShaft.Count - 1
                    ' Supports is indexed by the support number itself, whereas elementNumberArray
                    ' is searched by position. The loop runs over mShaft.Count entries and stops
                    ' at the first element whose number matches.
                    If mShaft.Supports(mSupportNumber).ElementNumber = Val(elementNumberArray(mCounter)) Then
                        mIndex = mCounter
                        mShaft.SupportElementIndex = mIndex

                        Exit For
                    End If
                Next mCounter
            End If

            mItem = SELSupports.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                                            1, SELSupports_Row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 6157

            Call SELSupports.SetItem(mItem, hCol(2), mCol, 0, 0, elementNumberArray,
                0, 0, "", 0, 0, 2, CInt(mIndex), 2)

            ' The distance is formatted in the active document's units with the shaft's
            ' LengthPrecision, the same way as the section values.
            sTemp = mActiveDoc.UnitsOfMeasure.FormatUnit(1,
                mShaft.Supports(mSupportNumber).SupportDistance, mShaft.UOM.LengthPrecision)

            mItem = SELSupports.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                        1, SELSupports_Row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            Call SELSupports.SetItem(mItem, hCol(2), mCol, 0, 0, sTemp,
                0, 0, "", 0, 0, 1, 0, 3)

            'This is the boolean value for the support - set it as the qualifier below - it should read as true or false
            mItem = SELSupports.InsertItem(0, SELISTCTRLXLib.SELVInsertAfter.SELVInsertAtEnd,
                        1, SELSupports_Row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            mCol = 2061

            ' The two SetItem calls differ only in the fifth argument, 4 or 0. That argument is
            ' where the AxiallyRigid state is carried, with the 10 in place of the 1 used by the
            ' text rows.
            If mShaft.Supports(mSupportNumber).AxiallyRigid Then
                Call SELSupports.SetItem(mItem, hCol(2), mCol, 4, 0, 0,
                                        0, 0, "", 0, 0, 10, 0, 4)

            Else
                Call SELSupports.SetItem(mItem, hCol(2), mCol, 0, 0, 0,
                     0, 0, "", 0, 0, 10, 0, 4)

            End If

        Catch ex As Exception
            If mApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            ' Fits the columns and restores the selection mode and dirty font even if an earlier
            ' step threw, so the rebuilt control stays usable.
            Call SELSupports.BestFitAllColumns()
            SELSupports.SingleRowSelection = True
            SELSupports.SetDirtyCellFontType(SEDirtyFont)

            mActiveDoc = Nothing
            mApp = Nothing

        End Try

    End Sub


End Class
End Namespace
