' Handles edits made in the beam form's two list controls: the section parameter grid and the
' supports grid. Each Let...Parameters function attaches to the running Solid Edge application and
' reads typed cell text through the active document's unit system. It passes the new value,
' together with the old one, to a Check or Validate helper and stores the result in mBeams. It
' then writes the formatted value back to the cell with SetItem. ActiveSupportNumber is state
' shared between support clicks: column 1 sets it, and the distance, axially rigid and fixed
' columns act on that support. ValidateDistance limits a support distance to the section length.
#Region " Beam namespace"
Namespace Beam

Partial Friend Class frmBeams
    Inherits Form

    ''' <summary>
    ''' Handles an edited cell of the I-beam grid, where lParam is the column code 71 to 75 and
    ''' strCell is the typed text. The I-beam has five dimensions, including TopWidth at 73. The
    ''' result is True only when SetItem accepts the rewritten cell. Under On Error Resume Next, a
    ''' failing ParseUnit skips the whole assignment, so the Section1 property keeps its old value.
    ''' The next line then formats that old value, and the cell shows it again.
    ''' </summary>
    Private Function LetIBeamParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, _
                                        ByVal strCell As Object) As Boolean
        'Assume failure until proven otherwise
        LetIBeamParameters = False
        'If user defined values are invalid, old values are taken
        On Error Resume Next

        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        ' GetObject with no path attaches to an already running Solid Edge instance rather than
        ' starting a new one.
        oApp = GetObject(, "SolidEdge.Application")
        doc = oApp.ActiveDocument
        Dim strNew As Object ' The edited value user has entered
        Dim hItem2 As Integer
        Select Case lParam

            ' ParseUnit and FormatUnit both use unit type 1, so the text the user typed is parsed
            ' and then reformatted the same way. The cell therefore ends up with the document's
            ' normalized form of the entered value.
            Case 71
                ' The Check helpers take the current value first and the parsed candidate second,
                ' and whatever they return becomes the stored dimension.
                mBeams.Section1.Width = CheckFlangeWidth(mBeams.Section1.Width, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Width))

            Case 72
                mBeams.Section1.Height = CheckHeight(mBeams.Section1.Height, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Height))

            ' Code 73 is TopWidth here, but it is FlangeThickness in the L-beam and C-channel
            ' handlers, because those sections have no top width.
            Case 73
                mBeams.Section1.TopWidth = CheckFlangeWidth(mBeams.Section1.TopWidth, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.TopWidth))

            Case 74
                mBeams.Section1.FlangeThickness = CheckFlangeThickness(mBeams.Section1.FlangeThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.FlangeThickness))

            Case 75
                mBeams.Section1.WebThickness = CheckWebThickness(mBeams.Section1.WebThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.WebThickness))

        End Select
        hItem2 = 6157
        ' The column code lParam goes back as the last argument, so the rewritten cell keeps the
        ' same code the Select dispatched on.
        If SELBeamParameters.SetItem(hItem, hCol, hItem2, 0&, 0&, strNew, 0&, 0&, "", 0, 0, 1, 0&, lParam) Then
            LetIBeamParameters = True
        End If


        'Set the selection state for the listctrlx.
        SELBeamParameters.SingleRowSelection = True

        ' Releasing the local COM references once the cell is updated.
        oApp = Nothing
        doc = Nothing
    End Function

    ''' <summary>
    ''' Handles the L-beam grid, which has four dimensions. Codes 71 and 72 match the I-beam, while
    ''' 73 and 74 map to flange and web thickness. The parse, check, format and SetItem sequence and
    ''' the failure behaviour are the same as in LetIBeamParameters.
    ''' </summary>
    Private Function LetLBeamParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, _
                                       ByVal strCell As Object) As Boolean
        'Assume failure until proven otherwise
        LetLBeamParameters = False
        'If user defined values are invalid, old values are taken
        On Error Resume Next

        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        oApp = GetObject(, "SolidEdge.Application")
        doc = oApp.ActiveDocument
        Dim strNew As Object ' The edited value user has entered
        Dim hItem2 As Integer
        Select Case lParam

            Case 71
                mBeams.Section1.Width = CheckFlangeWidth(mBeams.Section1.Width, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Width))

            Case 72
                mBeams.Section1.Height = CheckHeight(mBeams.Section1.Height, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Height))

            Case 73
                mBeams.Section1.FlangeThickness = CheckFlangeThickness(mBeams.Section1.FlangeThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.FlangeThickness))

            Case 74
                mBeams.Section1.WebThickness = CheckWebThickness(mBeams.Section1.WebThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.WebThickness))

        End Select
        hItem2 = 6157
        If SELBeamParameters.SetItem(hItem, hCol, hItem2, 0&, 0&, strNew, 0&, 0&, "", 0, 0, 1, 0&, lParam) Then
            LetLBeamParameters = True
        End If


        'Set the selection state for the listctrlx.
        SELBeamParameters.SingleRowSelection = True

        oApp = Nothing
        doc = Nothing
    End Function

    ''' <summary>
    ''' Handles the C-channel grid, with the same four codes and the same mapping as the L-beam
    ''' handler. The parse, check, format and write-back steps are identical.
    ''' </summary>
    Private Function LetCChannelParameters(ByVal hItem As Object, ByVal hCol As Object, ByVal lParam As Integer, _
                                     ByVal strCell As Object) As Boolean
        'Assume failure until proven otherwise
        LetCChannelParameters = False
        'If user defined values are invalid, old values are taken
        On Error Resume Next

        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        oApp = GetObject(, "SolidEdge.Application")
        doc = oApp.ActiveDocument
        Dim strNew As Object ' The edited value user has entered
        Dim hItem2 As Integer
        Select Case lParam

            Case 71
                mBeams.Section1.Width = CheckFlangeWidth(mBeams.Section1.Width, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Width))

            Case 72
                mBeams.Section1.Height = CheckHeight(mBeams.Section1.Height, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.Height))

            Case 73
                mBeams.Section1.FlangeThickness = CheckFlangeThickness(mBeams.Section1.FlangeThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.FlangeThickness))

            Case 74
                mBeams.Section1.WebThickness = CheckWebThickness(mBeams.Section1.WebThickness, _
                doc.UnitsOfMeasure.ParseUnit(1, Convert.ToString(strCell)))
                strNew = doc.UnitsOfMeasure.FormatUnit(1, Convert.ToDouble(mBeams.Section1.WebThickness))

        End Select
        hItem2 = 6157
        If SELBeamParameters.SetItem(hItem, hCol, hItem2, 0&, 0&, strNew, 0&, 0&, "", 0, 0, 1, 0&, lParam) Then
            LetCChannelParameters = True
        End If

        'Set the selection state for the listctrlx.
        SELBeamParameters.SingleRowSelection = True

        oApp = Nothing
        doc = Nothing
    End Function

    ''' <summary>
    ''' Handles a click or edit in the supports grid. The function dispatches on the column code
    ''' read from the cell itself, not on a passed parameter. The result is True only when one of
    ''' the SetItem calls succeeds. Branches that only change support flags leave it False.
    ''' </summary>
    Private Function LetSupportParameters(ByVal hItem As Object, ByVal hColumn As Object) As Boolean

        ' Assume failure until proven otherwise
        LetSupportParameters = False
        ' If user defined values are invalid, old values are taken

        On Error Resume Next

        Dim oApp As SolidEdge.Framework.Interop.Application
        Dim doc As SolidEdge.Framework.Interop.SolidEdgeDocument

        oApp = GetObject(, "SolidEdge.Application")
        doc = oApp.ActiveDocument

        ' Get the cell data or column depending on what was clicked
        Dim strCell, strCellNum, CellData, ARestraint As Object
        Dim strNew As Object ' The edited value user has entered
        Dim hItem2 As Object

        ' GetItem fills ARestraint, strCell, CellData and strCellNum by reference. CellData
        ' carries the column code and ARestraint the requested cell state, which is tested against
        ' 7 and 3 below.
        SELSupports.GetItem(hItem, hColumn, SELVColFmtMask.SELVColFmtCellItemType, ARestraint, Nothing, strCell, _
            Nothing, CellData, Nothing, Nothing, Nothing, Nothing, Nothing, strCellNum)

        ' Converting through a string first lets CellData arrive as any variant type before it
        ' becomes an integer.
        Select Case Convert.ToInt32(Convert.ToString(CellData))

            Case 1
                ActiveSupportNumber = Convert.ToInt32(strCell(strCellNum))

            Case 2
                ' Unlike the Check helpers, ValidateDistance takes the parsed new value first and
                ' the old distance second.
                mBeams.Item(ActiveSupportNumber).SupportDistance = _
                        ValidateDistance(doc.UnitsOfMeasure.ParseUnit(1, _
                                                        Convert.ToString(strCell)), mBeams.Item(ActiveSupportNumber).SupportDistance)
                strNew = doc.UnitsOfMeasure.FormatUnit(1, mBeams.Item(ActiveSupportNumber).SupportDistance)

                hItem2 = CType(2061, SELISTCTRLXLib.SELVItemMask)
                If SELSupports.SetItem(hItem, hColumn, hItem2, 0, 0, _
                        strNew, 0, 0, "", 0, 0, 1, 0, 2) Then
                    LetSupportParameters = True
                End If

                ' Runs only after the cell has been rewritten. The active support number is
                ' refreshed first, and then the supports are reordered by ascending position.
                ActiveSupportNumber = GetActiveSupportNumber(ActiveSupportNumber)
                mBeams.ArrangeSupportsAscendingOrder()

            Case 3

                ' With a single support, the axially rigid cell is only rewritten with state 12
                ' and no support flag changes.
                If mBeams.SupportCount = 1 Then
                    hItem2 = CType(2060, SELISTCTRLXLib.SELVItemMask)
                    If SELSupports.SetItem(hItem, hColumn, hItem2, 12, 0, 0, 0&, 0, "", 0, 0, 10, 0&, 3) Then
                        LetSupportParameters = True
                    End If
                Else

                    ' Determine the other support number.
                    Dim otherSupportNumber As Short = GetOtherSupportNumber(ActiveSupportNumber)

                    ' If either the active support or the other one is fixed, the axially rigid
                    ' cell is rewritten and both flags stay as they are. A toggle takes effect
                    ' only when neither support is fixed.
                    If mBeams.Item(ActiveSupportNumber).Fixed = True Then
                        hItem2 = CType(2061, SELISTCTRLXLib.SELVItemMask)
                        If SELSupports.SetItem(hItem, hColumn, hItem2, 12, 0, 0&, 0, 0, "", 0, 0, 10, 0&, CellData) Then
                            LetSupportParameters = True
                        End If

                    ElseIf mBeams.Item(otherSupportNumber).Fixed = True Then
                        hItem2 = CType(2061, SELISTCTRLXLib.SELVItemMask)
                        If SELSupports.SetItem(hItem, hColumn, hItem2, 12, 0, 0&, 0, 0, "", 0, 0, 10, 0&, CellData) Then
                            LetSupportParameters = True
                        End If

                    Else

                        ' ARestraint 7 turns axial rigidity on and 3 turns it off; any other value
                        ' leaves it unchanged. CheckSupportsAxiallyRigid runs in either case, with
                        ' the active support number.
                        If ARestraint = 7 Then
                            mBeams.Item(ActiveSupportNumber).AxiallyRigid = True
                        ElseIf ARestraint = 3 Then
                            mBeams.Item(ActiveSupportNumber).AxiallyRigid = False
                        End If

                        mBeams.CheckSupportsAxiallyRigid(ActiveSupportNumber)
                    End If
                End If

            ' Fixed column. With a single support, the cell is rewritten with state 4 and no flag
            ' changes.
            Case 4

                If mBeams.SupportCount = 1 Then
                    hItem2 = CType(2061, SELISTCTRLXLib.SELVItemMask)
                    If SELSupports.SetItem(hItem, hColumn, hItem2, 4, 0, 0&, 0, 0, "", 0, 0, 10, 0&, 4) Then
                        LetSupportParameters = True
                    End If

                Else
                    ' Fixing a support also makes it axially rigid. A free other support then
                    ' loses its axial rigidity. Example: if A is fixed while B is free and rigid,
                    ' B becomes not rigid, and A becomes fixed and rigid.
                    If ARestraint = 7 Then 'if fixed is to be set 
                        mBeams.Item(ActiveSupportNumber).Fixed = True
                        Dim otherSupportNumber As Short = GetOtherSupportNumber(ActiveSupportNumber)
                        'check if Fixed is enabled for other supports as well
                        If mBeams.Item(otherSupportNumber).Fixed <> True Then 'column4
                            ' check axially rigid is on or off for other supports as well
                            If mBeams.Item(otherSupportNumber).AxiallyRigid <> False Then 'column3
                                'other support is not fixed and axially rigid is true ,make it false
                                mBeams.Item(otherSupportNumber).AxiallyRigid = False
                            End If
                        End If
                        ' we have this below code to update the axially rigid region for this support to grey out mode
                        mBeams.Item(ActiveSupportNumber).AxiallyRigid = True
                    ElseIf ARestraint = 3 Then 'if fixed is not to be set
                        ' Unfixing a support gives it the opposite axial rigidity of the other
                        ' support, so exactly one of the two stays rigid. If B is rigid, A becomes
                        ' not rigid; if B is not rigid, A becomes rigid.
                        Dim otherSupportNumber As Short = GetOtherSupportNumber(ActiveSupportNumber)
                        ' check axially rigid is on or off for other support as well
                        If mBeams.Item(otherSupportNumber).AxiallyRigid <> True Then
                            mBeams.Item(ActiveSupportNumber).AxiallyRigid = True
                        Else
                            mBeams.Item(ActiveSupportNumber).AxiallyRigid = False
                        End If
                        mBeams.Item(ActiveSupportNumber).Fixed = False
                    End If
                End If

        End Select

        'Set the selection state for the listctrlx.
        SELSupports.SingleRowSelection = True

        ' Releasing the COM references after the grid update.
        doc = Nothing
        oApp = Nothing
    End Function

    ''' <summary>
    ''' Rejects a distance only when it exceeds Section1.SectionLength; a value equal to the length
    ''' is accepted. Example: with length 1000 and an old distance of 300, an entry of 1200 shows
    ''' the message and returns 300, while an entry of 1000 returns 1000.
    ''' </summary>
    Private Function ValidateDistance(ByVal newDistance As Double, ByVal oldDistance As Double) As Double

        Try

            If newDistance > mBeams.Section1.SectionLength Then
                MsgBox(strErrorDistanceValidation, MsgBoxStyle.Exclamation, ComponentTitle)
                ValidateDistance = oldDistance
            Else
                ValidateDistance = newDistance
            End If

        Catch ex As Exception

        End Try

    End Function

End Class

End Namespace
#End Region
