' Fills three two-column result lists on the belt form (strength validation, factors and belt
' dimensions) from values already held in Me.SyncBelt, turning each value into display text. Each
' builder attaches to the running Solid Edge application, then clears and recreates both columns
' and clears all rows. It then appends one label row per result and writes the formatted value
' into column 1. Strength and dimension values go through the active document's unit formatting,
' while factors go through regionalObj number formatting. The builders share the
' InfinityResultPresent flag, so once any of them has shown the generic error, later failures stay
' silent until other code clears it.
Imports SELISTCTRLXLib
Imports System.Runtime.InteropServices
Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

#Region "SyncBelt"
    ''' <summary>
    ''' Lists the force results for the chosen standard: three rows for every standard, three more
    ''' for GATES_2012, PLUS_RB and PLUS_SHORE, and one power-rating row for CARLISLE, so CARLISLE
    ''' shows four rows, those three standards show six and any other standard shows three.
    ''' </summary>
    Private Sub BuildSELStrengthValidation()

        Dim lvitem As Object
        ' dat, flags and state are set to the same values before each use and are passed straight
        ' to the list control.
        Dim dat, state, flags As Integer
        Dim objValue As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' GetObject with no path attaches to an already running Solid Edge instance; if none
            ' runs it raises before anything is cleared, so the list keeps its previous columns
            ' and rows, and Catch sees objApplication still Nothing.
            objApplication = GetObject(, "SolidEdge.Application")
            doc = objApplication.ActiveDocument
            If Not IsNothing(doc) Then

                doc = objApplication.ActiveDocument 'get activedocument
            End If

            ' Columns are dropped and rebuilt on each call, so running this again after a new
            ' calculation replaces the headers instead of adding more columns.
            SELStrengthValidation.DeleteAllColumns()
            dat = 8 'START OF FIRST COLUMN
            flags = 8198
            SELStrengthValidation.InsertColumn(0, SELStrengthValidation_header1, flags, SELStrengthValidation_Header1_width, 0, 0, 0, dat, objValue)
            dat = 8
            flags = 8198
            SELStrengthValidation.InsertColumn(1, SELStrengthValidation_header2, flags, SELStrengthValidation_Header2_width, 0, 0, 0, dat, objValue)
            ' Rows are cleared only after the columns exist, and every InsertItem below appends at
            ' the end, so the display order is the order of the calls.
            SELStrengthValidation.DeleteAllItems()
            'Values
            lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            state = 5
            ' If no document is active, doc is Nothing and this first use of doc.UnitsOfMeasure
            ' raises, leaving the first label without a value and no further rows.
            SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TangentialForceResult)), 0, 0, "", 0, 0, 0, 0, 1)
            lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            state = 5
            SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.CentrifugalForceResult)), 0, 0, "", 0, 0, 0, 0, 2)
            lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
            state = 5
            SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TotalTensileForceResult)), 0, 0, "", 0, 0, 0, 0, 3)

            ' Rows 4 to 6 each repeat this same standard test, so they appear together or not at
            ' all.
            If StdChoosen = enmStandard.GATES_2012 Or StdChoosen = enmStandard.PLUS_RB Or StdChoosen = enmStandard.PLUS_SHORE Then
                lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                state = 5
                SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.TableLoadResult)), 0, 0, "", 0, 0, 0, 0, 4)
            End If
            If StdChoosen = enmStandard.GATES_2012 Or StdChoosen = enmStandard.PLUS_RB Or StdChoosen = enmStandard.PLUS_SHORE Then
                lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                state = 5
                SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.CalculatedLoadResult)), 0, 0, "", 0, 0, 0, 0, 5)
            End If
            If StdChoosen = enmStandard.GATES_2012 Or StdChoosen = enmStandard.PLUS_RB Or StdChoosen = enmStandard.PLUS_SHORE Then
                lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                state = 5
                SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(26, Me.SyncBelt.AllowableLoadResult)), 0, 0, "", 0, 0, 0, 0, 6)
            End If

            ' This row formats with unit code 48 instead of the 26 used for the rows above.
            If StdChoosen = enmStandard.CARLISLE Then
                lvitem = SELStrengthValidation.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELStrengthValidation_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0)
                state = 5
                SELStrengthValidation.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(48, Me.SyncBelt.PowerRatingOfBeltResult)), 0, 0, "", 0, 0, 0, 0, 7)
            End If

        Catch ex As Exception
            ' OrElse keeps DisplayAlerts from being read on a Nothing reference when GetObject
            ' itself failed; in that case the message is shown whatever the alert setting.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts Then
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If

        Finally
            ' Finally runs after success and failure alike, so columns are fitted and selection
            ' set even when the list was left partly filled.
            SELStrengthValidation.BestFitAllColumns()
            SELStrengthValidation.SingleRowSelection = True
            SELStrengthValidation.SetDirtyCellFontType(1)
            objApplication = Nothing
            doc = Nothing
            lvitem = Nothing
            objValue = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Lists three factors as plain numbers with no unit conversion, so doc is fetched but never
    ''' used for formatting here; rows appear in the order row5, row3, row4.
    ''' </summary>
    Private Sub BuildSELFactors()

        Dim lvitem As Object
        Dim dat, state, flags As Integer
        Dim objValue As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' If no instance runs, this raises before the list is cleared, so the previous rows
            ' stay and only the Finally settings are applied.
            objApplication = GetObject(, "SolidEdge.Application")
            doc = objApplication.ActiveDocument
            If Not IsNothing(doc) Then

                doc = objApplication.ActiveDocument 'get activedocument
            End If

            SELFactors.DeleteAllColumns()
            dat = 8 'START OF FIRST COLUMN
            flags = 8198
            SELFactors.InsertColumn(0, SELFactors_header1, flags, SELFactors_Header1_width, 0, 0, 0, dat, objValue)
            dat = 8
            flags = 8198
            SELFactors.InsertColumn(1, SELFactors_header2, flags, SELFactors_Header2_width, 0, 0, 0, dat, objValue)
            SELFactors.DeleteAllItems()

            ' The last SetItem argument follows the row constant's number (5 here) rather than the
            ' insert position, which is 0 for this first row.
            lvitem = SELFactors.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELFactors_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'NUMBER OF SPROCKET TEETH IN MESH
            state = 5
            ' Each factor goes through the same two steps, regionalObj.FormatNumber and then
            ' Convert_LocalisedNegativeSignToMinus, before it is written into column 1.
            SELFactors.SetItem(lvitem, 1, state, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(Me.SyncBelt.TeethInMeshResult, ""))), 0, 0, "", 0, 0, 0, 0, 5)

            lvitem = SELFactors.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELFactors_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'TEETH IN MESH FACTOR
            state = 5
            SELFactors.SetItem(lvitem, 1, state, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(Me.SyncBelt.TeethInMeshFactorResult, ""))), 0, 0, "", 0, 0, 0, 0, 3)

            lvitem = SELFactors.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELFactors_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'WIDTH FACTOR
            state = 5
            SELFactors.SetItem(lvitem, 1, state, 0, 0, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(Me.SyncBelt.WidthFactorResult, ""))), 0, 0, "", 0, 0, 0, 0, 4)

        Catch ex As Exception
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts Then
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If

        Finally
            SELFactors.BestFitAllColumns()
            SELFactors.SingleRowSelection = True
            SELFactors.SetDirtyCellFontType(1)
            objApplication = Nothing
            lvitem = Nothing
            objValue = Nothing

        End Try
    End Sub
    ''' <summary>
    ''' Lists seven tooth and belt geometry values for every standard, with lengths formatted as
    ''' igUnitDistance at Me.SyncBelt.UOM.LengthPrecision and the tooth angle as igUnitAngle at
    ''' AnglePrecision, so the shown decimals follow the UOM settings held with SyncBelt.
    ''' </summary>
    Private Sub BuildSELBeltDimensions()

        Dim lvitem As Object
        Dim dat, state, flags As Integer
        Dim objValue As Object
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' As in the other builders, a failure here happens before the columns are cleared, so
            ' the old list contents remain.
            objApplication = GetObject(, "SolidEdge.Application")
            doc = objApplication.ActiveDocument
            If Not IsNothing(doc) Then

                doc = objApplication.ActiveDocument 'get activedocument
            End If

            SELBeltDimensions.DeleteAllColumns()
            dat = 8 'START OF FIRST COLUMN
            flags = 8198
            SELBeltDimensions.InsertColumn(0, SELBeltDimensions_header1, flags, SELBeltDimensions_Header1_width, 0, 0, 0, dat, objValue)
            dat = 8
            flags = 8198
            SELBeltDimensions.InsertColumn(1, SELBeltDimensions_header2, flags, SELBeltDimensions_Header2_width, 0, 0, 0, dat, objValue)
            SELBeltDimensions.DeleteAllItems()
            'Values

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row1, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'BELT PITCH
            state = 5
            ' If no document is active, this first doc access raises; the belt pitch label stays
            ' without a value and the remaining six rows are never added.
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.BeltPitchResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 1)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row2, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'TOOTH ANGLE
            state = 5
            ' The tooth angle row is the only one using igUnitAngle and AnglePrecision; changing a
            ' row between length and angle needs both arguments changed together.
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitAngle, Me.SyncBelt.ToothAngleResult, Me.SyncBelt.UOM.AnglePrecision)), 0, 0, "", 0, 0, 0, 0, 2)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row3, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'TOOTH HEIGHT
            state = 5
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.ToothHeightResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 3)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row4, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'TOOTH TOP WIDTH
            state = 5
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.ToothTopWidthResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 4)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row5, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'RADIUS OF THE TOOTH TOP FILLET
            state = 5
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.ToothTopFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 5)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row6, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'RADIUS OF THE TOOTH ROOT FILLET
            state = 5
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.ToothRootFilletRadiusResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 6)

            lvitem = SELBeltDimensions.InsertItem(0, SELVInsertAfter.svInsertAfterLast, 1, SELBeltDimensions_row7, 0, 0, 0, 0, "", 0, 0, 0, 0, 0) 'TOTAL BELT HEIGHT
            state = 5
            SELBeltDimensions.SetItem(lvitem, 1, state, 0, 0, CStr(doc.UnitsOfMeasure.FormatUnit(SolidEdgeConstants.UnitTypeConstants.igUnitDistance, Me.SyncBelt.TotalBeltHeightResult, Me.SyncBelt.UOM.LengthPrecision)), 0, 0, "", 0, 0, 0, 0, 7)

        Catch ex As Exception
            ' The error box appears only when the application allows alerts or could not be
            ' reached, and at most once while InfinityResultPresent stays set.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts Then
                If Not InfinityResultPresent Then
                    MsgBox(errGeneric, vbInformation, Me.Text)
                    InfinityResultPresent = True
                End If
            End If

        Finally
            ' Placed in Finally as in the other builders, so a failed fill still leaves fitted
            ' columns, single-row selection and the dirty-cell font setting.
            SELBeltDimensions.BestFitAllColumns()
            SELBeltDimensions.SingleRowSelection = True
            SELBeltDimensions.SetDirtyCellFontType(1)
            objApplication = Nothing
            doc = Nothing
            lvitem = Nothing
            objValue = Nothing

        End Try
    End Sub
#End Region


End Class
End Namespace
