' Event handlers for an extension spring calculator form hosted in Solid Edge. Load creates the
' spring model and the database and regional helpers, fills inputs from the edited part or from
' the last command, opens the database connection, builds the lists, runs Calculate, checks the
' active Solid Edge document and sizes the lists for DPI. The shared field loadStatus steers this:
' 0 while loading, 2 makes the form close, 1 after a full load. Edits in the lists and changes to
' the constraint check boxes or option buttons rebuild the affected lists and disable btnCreate.
' Close releases the connection and the shared objects.
Imports SEERCommon

Namespace ExtensionSpring
    Partial Friend Class frmExtensionSpring
        Inherits System.Windows.Forms.Form

        ''' <summary>
        ''' Each step depends on the one before it: input values must be loaded before the
        ''' connection opens and the lists are built, and Calculate runs last. Any exception is
        ''' caught below and shown as errGeneric.
        ''' </summary>
        Private Sub frmExtensionSpring_Load(sender As Object, e As EventArgs) Handles MyBase.Load
            'Modified the textboxes to capture what regional settings it should follow, i.e decimal characters for now
            'form level variables/initialization code

            Dim objApp As SolidEdge.Framework.Interop.Application
            Dim objActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
            Try
                ' The steps below can set loadStatus to 2, which disposes the form before the
                ' database is touched.
                loadStatus = 0
                ExtensionSpring = New SEERExtensionSpring

                dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")
                regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
                ' In edit mode Mapstrings runs a second time, after Get_SEProperties has loaded
                ' the part's values.
                Mapstrings()
                Globals.SetFlatStyleForAllButtons(Me)
                Globals.SetBackColorForAllTextBoxes(Me)

                ' When editing an existing part, its Solid Edge properties supply the inputs and
                ' the create button gets the update caption; otherwise the first option of each
                ' group is selected and the last command is restored.
                If EditFlag Then
                    Get_SEProperties()
                    Mapstrings()
                    btnCreate.Text = CaptionUpdate
                Else
                    'None of the SE files have been modified.
                    'so prefill the last command run by the user on starting the software.
                    optionDeflection_0.Checked = True
                    optionSpringDiameter_0.Checked = True
                    Dim bNotNull = True
                    ' Get_LastCommand fills tempData for property ID 8 and clears bNotNull when
                    ' nothing is stored, so Seperate_Data only parses real data.
                    Dim ssddPhysicalPropertyID As Integer = 8
                    Dim iObj = New SEERCommon.SEERIOProperties()
                    iObj.Get_LastCommand(tempData, ssddPhysicalPropertyID, bNotNull)
                    If bNotNull Then Seperate_Data(tempData)
                End If
                ' loadStatus 2 from the loading steps above ends the load here, with no connection
                ' opened.
                If loadStatus = 2 Then
                    Dispose(True)
                    Exit Sub
                End If
                ' A connection that cannot be opened for the chosen standard gives Nothing, and
                ' the form then shows errDatabase and closes.
                DBConnection = dbObj.OpenConnection(stdChoosen)
                If IsNothing(DBConnection) Then
                    MsgBox(errDatabase, 16, Text)
                    Dispose(True)
                    Exit Sub
                End If

                FillArraySafty()
                ' Wire diameters are filled for the material already held by ExtensionSpring, so
                ' edited or restored input decides the list.
                fillWireDia(ExtensionSpring.Material)

                ExtensionSpring.UOM.GetActiveDocumentUOM()

                ' Row values are set before both lists are built, and Calculate runs on what they
                ' show.
                LetAddRowValues()
                buildSELInputDimensions()
                buildSELGeneralParameters()
                Calculate()
                ' GetObject attaches to a running Solid Edge instance; if none is running it
                ' throws and the Catch block reports errGeneric.
                objApp = GetObject(, "SolidEdge.Application")

                objActiveDoc = objApp.ActiveDocument

                ' The document type and count at start are saved only on a normal load, for code
                ' that compares them later.
                If loadStatus = 0 Then
                    'Assigning Document type
                    MyStartDocType = objApp.ActiveDocumentType

                    'Assigning no of documents
                    MyStartDocCount = objApp.Documents.Count

                    ' An assembly with an empty path has never been saved, so the form reports
                    ' AssemblyBeginErr and closes.
                    If (objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso objActiveDoc.Path = "" Then
                        MsgBox(AssemblyBeginErr, 16, Text)
                        Me.Dispose(True)
                        objActiveDoc = Nothing
                        objApp = Nothing

                        Exit Sub
                    End If

                End If

                ' Reaching this point marks a full load.
                loadStatus = 1

                'set the calculate button as the accept button when ever Extension sprng form is loaded
                Me.AcceptButton = btnCalculate
                Me.CancelButton = btnCancel


                TabControl1.SelectTab(0)
                btnCalculate.Select()

                ' Width leaves a margin equal to Left on both sides. Height is the frame height
                ' times about scaled 191 over scaled 220; at scale 1 a 220 px frame gives a 191 px
                ' list.
                SELInputDimensions.Width = frmInputDimensions.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELInputDimensions.Left
                SELInputDimensions.Height = CInt(
                    frmInputDimensions.Height * ((FileUtils.SEDPIHelperScalePixelsX(191) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(220)) / FileUtils.SEDPIHelperScalePixelsX(100))
                ' Same sizing with a ratio of 108 over 137.
                SELGeneralParameters.Width = frmGeneralParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELGeneralParameters.Left
                SELGeneralParameters.Height = CInt(
                    frmGeneralParameters.Height * ((FileUtils.SEDPIHelperScalePixelsX(108) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(137)) / FileUtils.SEDPIHelperScalePixelsX(100))
                ' Same sizing with a ratio of 191 over 242 for both result lists.
                SELResultDimensions.Width = frameResultDimensions.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELResultDimensions.Left
                SELResultDimensions.Height = CInt(
                    frameResultDimensions.Height * ((FileUtils.SEDPIHelperScalePixelsX(191) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(242)) / FileUtils.SEDPIHelperScalePixelsX(100))
                SELStrengths.Width = frmOutput1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELStrengths.Left
                SELStrengths.Height = CInt(
                    frmOutput1.Height * ((FileUtils.SEDPIHelperScalePixelsX(191) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(242)) / FileUtils.SEDPIHelperScalePixelsX(100))

                SELInputDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                SELGeneralParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                ' Both result lists start 7 scaled pixels below txtStrengthCheck.
                SELResultDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height
                SELStrengths.Top = FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height

            Catch ex As Exception
                ' The message is suppressed when Solid Edge is reached but has DisplayAlerts
                ' turned off.
                If objApp Is Nothing OrElse objApp.DisplayAlerts = True Then _
                    MsgBox(errGeneric, 64, Text)
            Finally
                ' COM references are cleared on every exit path, including the early returns.
                objActiveDoc = Nothing
                objApp = Nothing
            End Try
        End Sub

        ''' <summary>
        ''' The connection is closed only if it is open. Errors from CloseConnection1 are ignored so
        ''' that the rest of the cleanup still runs.
        ''' </summary>
        Private Sub frmExtensionSpring_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

            If Not IsNothing(DBConnection) Then
                If DBConnection.State = ConnectionState.Open Then
                    DBConnection.Close()
                    DBConnection.Dispose()
                End If
            End If
            Try
                dbObj.CloseConnection1()
                DBConnection = Nothing
            Catch ex As Exception
            End Try

            ExtensionSpring = Nothing
            dbObj = Nothing
            regionalObj = Nothing
            Dispose(True)
        End Sub

        ''' <summary>
        ''' The changed cell is copied into the model, and btnCreate stays disabled until the next
        ''' calculation.
        ''' </summary>
        Private Sub SELGeneralParameters_DataChanged(sender As Object, e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELGeneralParameters.DataChanged
            Try
                CollectSELGeneralParameters(e.hItem, e.hColumn)
                btnCreate.Enabled = False
            Catch
                MsgBox(errGeneric, 64, Text)
            End Try

        End Sub

        ''' <summary>
        ''' Only cells of item type 9, the hook type cell, open a dialog. In edit mode clicks are
        ''' ignored.
        ''' </summary>
        Private Sub SELGeneralParameters_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SELGeneralParameters.OnItemClicked

            ' With On Error Resume Next a failing statement is skipped, so the cursor reset at the
            ' end still runs.
            On Error Resume Next
            Dim j As Integer
            Dim Text, Data, strID, ItemType As Object

            If EditFlag = True Then Exit Sub

            Me.Cursor = Cursors.WaitCursor

            SELGeneralParameters.GetItem(e.hItem, e.hColumn, SELVColFmtMask.SELVColFmtCellItemType, strID, Nothing, Text, Nothing, ItemType, Nothing, Nothing, Nothing, Nothing, Nothing, Data)

            ' ItemType comes back as an Object and is converted through its string form.
            j = Convert.ToInt32(Convert.ToString(ItemType))

            Select Case j
                Case 9
                    Dim HookForm As New frmExtensionSelectHookForm()

                    ' The dialog shows the six hook names from ArrayHookType and starts on the
                    ' current hook.
                    HookForm.ListView1.Items(0).Text = ArrayHookType(0)
                    HookForm.ListView1.Items(1).Text = ArrayHookType(1)
                    HookForm.ListView1.Items(2).Text = ArrayHookType(2)
                    HookForm.ListView1.Items(3).Text = ArrayHookType(3)
                    HookForm.ListView1.Items(4).Text = ArrayHookType(4)
                    HookForm.ListView1.Items(5).Text = ArrayHookType(5)
                    HookForm.SelectedHookType = ExtensionSpring.HookType

                    If (HookForm.ShowDialog() = Windows.Forms.DialogResult.OK) Then
                        If HookForm.ListView1.Items.Count <> 0 Then
                            ' The index of the selected row becomes the hook type. The cell is
                            ' then rewritten with that index so the list shows the new choice.
                            ExtensionSpring.HookType = HookForm.ListView1.SelectedIndices(0)
                        End If
                        Dim Data1 As Integer = 6413
                        SELGeneralParameters.SetItem(e.hItem, 1, Data1, 8, 0, ArrayHookType, 0, 0, GeneralParametersTooltip1, 0, 0, 2, CInt(ExtensionSpring.HookType), ItemType)
                        btnCreate.Enabled = False
                        HookTypeOkClickedFlag = 0
                    End If
                    ' The dialog is disposed whether it returned OK or not.
                    HookForm.Dispose()

            End Select

            Me.Cursor = Cursors.Default
            SELGeneralParameters.Refresh()
        End Sub

        Private Sub SELInputDimensions_DataChanged(sender As Object, e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELInputDimensions.DataChanged
            Try
                CollectSELInputDimensions(e.hItem, e.hColumn)
                btnCreate.Enabled = False
            Catch
                MsgBox(errGeneric, 64, Text)
            End Try

        End Sub

        ''' <summary>
        ''' The diameter options can be used only while the constraint box is checked. Only the
        ''' general parameters list is rebuilt.
        ''' </summary>
        Private Sub chkDiamterCostraints_CheckedChanged(sender As Object, e As EventArgs) Handles chkDiamterCostraints.CheckedChanged
            Try
                If chkDiamterCostraints.Checked = True Then
                    optionSpringDiameter_0.Enabled = True
                    optionSpringDiameter_1.Enabled = True
                Else
                    optionSpringDiameter_0.Enabled = False
                    optionSpringDiameter_1.Enabled = False
                End If

                LetAddRowValues()
                buildSELGeneralParameters()
                btnCreate.Enabled = False
            Catch
                MsgBox(errGeneric, 64, Text)
            End Try
        End Sub


        ''' <summary>
        ''' A deflection constraint change rebuilds the input and result lists as well as the
        ''' general list, and btnCreate is disabled.
        ''' </summary>
        Private Sub chkDeflectionConstraints_CheckedChanged(sender As Object, e As EventArgs) Handles chkDeflectionConstraints.CheckedChanged

            Try
                If chkDeflectionConstraints.CheckState = CheckState.Checked Then
                    optionDeflection_0.Enabled = True
                    optionDeflection_1.Enabled = True
                Else
                    optionDeflection_0.Enabled = False
                    optionDeflection_1.Enabled = False
                End If

                LetAddRowValues()
                buildSELGeneralParameters()
                buildSELInputDimensions()
                buildSELResultDimensions()
                btnCreate.Enabled = False

            Catch
                MsgBox(errGeneric, 64, Text)
            End Try
        End Sub

        Private Sub optionSpringDiameter_CheckedChanged(sender As Object, e As EventArgs) Handles optionSpringDiameter_0.CheckedChanged, _
            optionSpringDiameter_1.CheckedChanged
            Try
                LetAddRowValues()
                buildSELGeneralParameters()
                btnCreate.Enabled = False
            Catch
                MsgBox(errGeneric, 64, Text)
            End Try
        End Sub


        ''' <summary>
        ''' Re-applies the enabled state from the deflection check box. It rebuilds the general and
        ''' result lists, leaving the input list as it is.
        ''' </summary>
        Private Sub optionDeflection_CheckedChanged(sender As Object, e As EventArgs) Handles optionDeflection_0.CheckedChanged, optionDeflection_1.CheckedChanged
            Try
                If chkDeflectionConstraints.CheckState = CheckState.Checked Then
                    optionDeflection_0.Enabled = True
                    optionDeflection_1.Enabled = True
                Else
                    optionDeflection_0.Enabled = False
                    optionDeflection_1.Enabled = False
                End If

                LetAddRowValues()
                buildSELGeneralParameters()
                buildSELResultDimensions()
                btnCreate.Enabled = False
            Catch
                MsgBox(errGeneric, 64, Text)
            End Try
        End Sub
    End Class
End Namespace
