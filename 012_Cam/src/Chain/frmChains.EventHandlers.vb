' Handles the events of the chain-drive design dialog. On load it creates the SEERChains model,
' the regional-settings helper and the database helper, then fills the inputs: through
' Get_SEProperties in edit mode, or from the last stored command otherwise. It then opens the
' database connection, builds the ten SEList controls and sizes each one inside its group box. The
' shared Chains object holds the state that every handler reads and writes; list edits, the
' service-factor cell and the guide dialog change it, disable Create and rebuild the lists that
' depend on it. Create hides the form, builds the part, adds assembly relations when the guide
' says Yes, and then closes.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports SEERCommon

Namespace Chain
Partial Friend Class frmChains
    Inherits System.Windows.Forms.Form

    'generic variables

    Private Sub frmChains_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' The Solid Edge COM references live only for this handler and are released in the Finally
        ' block.
        Dim SEAppObject As SolidEdge.Framework.Interop.Application
        Dim SeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim bInUse As Boolean
        Dim bResult As Boolean

        SEAppObject = Nothing
        SeDocument = Nothing

        Try
            ' loadStatus tracks loading: it starts at 0, a value of 2 after the input step makes
            ' the form dispose itself, and 1 is set once every list is built. The assembly check
            ' below runs only while it is still 0.
            loadStatus = 0
            Chains = New SEERChains
            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

            ' MapStrings runs here and, in edit mode, again after Get_SEProperties has read the
            ' stored values.
            Call MapStrings()

            If (EditFlag = True) Then

                Call Get_SEProperties()
                ' EditSprocketNumber mirrors CurrentSprocketNumber in both branches: the number
                ' read from the document in edit mode, and 1 for a new design.
                EditSprocketNumber = CurrentSprocketNumber
                Call MapStrings()
                btnCreate.Text = CaptionUpdate

            Else

                CurrentSprocketNumber = 1
                EditSprocketNumber = CurrentSprocketNumber

                ' bInUse is set True before the call, and tempData is split into the inputs by
                ' Seperate_Data only if Get_LastCommand leaves it True.
                bInUse = True
                Dim oPropHandler As New SEERCommon.SEERIOProperties
                bResult = oPropHandler.Get_LastCommand(tempData, 6, bInUse)
                If (bInUse = True) Then Seperate_Data(tempData)

            End If

            ' A loadStatus of 2 at this point ends the load before any database connection is
            ' opened.
            If (loadStatus = 2) Then
                Me.Dispose(True)
            Else
                'open connection
                DbConnection = dbObj.OpenConnection(StdChoosen)
                ' Without a connection the form shows errDatabase and disposes itself, and no list
                ' is built.
                If IsNothing(DbConnection) Then
                    VB.MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                    Me.Dispose(True)
                Else
                    ' The active document's units are read before the chain selection input is
                    ' filled for Chains.ChainType.
                    Chains.UOM.GetActiveDocumentUOM()
                    Call FillArrayChainSelectionInput(Chains.ChainType)
                    ' GetObject with an empty path attaches to the Solid Edge instance that is
                    ' already running rather than starting one.
                    SEAppObject = GetObject(, "SolidEdge.Application")
                    SeDocument = SEAppObject.ActiveDocument

                    If (loadStatus = 0) Then
                        ' The starting document type and document count are kept in form fields.
                        MyStartDocType = SEAppObject.ActiveDocumentType
                        MyStartDocCount = SEAppObject.Documents.Count

                        ' Ordinary and synchronous assembly documents both count as assemblies. An
                        ' assembly whose Path is empty stops the load with AssemblyBeginErr, and
                        ' the Finally block still runs after Exit Sub.
                        If ((SEAppObject.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument) Or (SEAppObject.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument)) Then
                            If (SeDocument.Path = "") Then
                                VB.MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)
                                Me.Dispose(True)
                                SeDocument = Nothing
                                SEAppObject = Nothing
                                Exit Sub
                            Else
                                ' A new design inside an assembly with a path defaults the
                                ' relation to Yes. In edit mode the value already loaded is kept.
                                If Not EditFlag Then
                                    Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Yes
                                End If
                            End If
                        Else
                            ' Any other document type sets the relation to Locked. The guide
                            ' dialog then shows the checkbox unchecked and disabled, and Create
                            ' skips CreateAssemblyRelations.
                            Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Locked
                        End If
                    End If
                    System.Windows.Forms.Application.DoEvents()

                    ' LetAddRowValues runs before the first three lists are built, the same order
                    ' the guide dialog uses when it refreshes.
                    Call LetAddRowValues()
                    Call BuildSEList1()
                    Call BuildSEList2()
                    Call BuildSEList3()

                    ' Setting Checked in code does not raise the Click handlers below, so lists 9
                    ' and 10 are not rebuilt here.
                    If (Chains.CurrentDimension() = SEERChains.ChainDimensionType.CurrentDimensionIsMax) Then
                        radioMax.Checked = True
                    Else
                        radioMin.Checked = True
                    End If
                    If (Chains.StrengthCheckResult = False) Then
                        txtStrengthCheck.Text = FailedCaption
                    Else
                        txtStrengthCheck.Text = PassCaption
                    End If
                    ' Calculate_Results runs before lists 4 to 10 are built. Those lists sit in
                    ' the calculated-results, strength-validation and dimension groups.
                    Call Calculate_Results()

                    Call BuildSEList4()
                    Call BuildSEList5()
                    Call BuildSEList6()
                    Call BuildSEList7()
                    Call BuildSEList8()
                    Call BuildSEList9()
                    Call BuildSEList10()

                    loadStatus = 1

                    ' The form opens on the first tab with Calculate focused. Enter triggers
                    ' Calculate and Escape triggers Cancel.
                    TabControl1.SelectedIndex = 0

                    Me.AcceptButton = btnCalculate
                    Me.CancelButton = btnCancel
                    'standard sizes
                    TabControl1.SelectTab(0)
                    btnCalculate.Select()

                    'group0: from y=15 , height =192, width distance between lists 2 pixels
                    Me.SEListControl1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    ' The width takes twice the list's Left offset from the group width, so the
                    ' right margin matches the left one. For example, if the helper returns 2
                    ' unchanged, a group 400 wide with Left 6 gives a list 388 wide that ends 6
                    ' short of the group edge.
                    Me.SEListControl1.Width = Me.groupDesignParameters1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl1.Left
                    ' The height keeps the list's share of its group, 192 parts out of 224, with
                    ' each constant passed through FileUtils.SEDPIHelperScalePixelsX. If the
                    ' helper returns its arguments unchanged, a group 224 high gives
                    ' (19200/224)/100 × 224 = 192. Each list below uses its own pair of numbers in
                    ' the same formula.
                    Me.SEListControl1.Height = Me.groupDesignParameters1.Height * ((FileUtils.SEDPIHelperScalePixelsX(192) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(224)) / FileUtils.SEDPIHelperScalePixelsX(100)


                    'group1: from y=15 , height =85, width distance between lists 2 pixels
                    Me.SEListControl2.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl2.Width = Me.groupDesignParameters2.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl2.Left
                    Me.SEListControl2.Height = Me.groupDesignParameters2.Height * ((FileUtils.SEDPIHelperScalePixelsX(85) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(110)) / FileUtils.SEDPIHelperScalePixelsX(100)


                    'group1: from y=15 , height =87, width distance between lists 2 pixels
                    Me.SEListControl3.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl3.Width = Me.groupDesignParameters3.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl3.Left
                    Me.SEListControl3.Height = Me.groupDesignParameters3.Height * ((FileUtils.SEDPIHelperScalePixelsX(87) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(112)) / FileUtils.SEDPIHelperScalePixelsX(100)


                    'group2: from y=15 , height =108, width distance between lists 2 pixels
                    Me.SEListControl4.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl4.Width = Me.groupCalculatedResults1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl4.Left
                    Me.SEListControl4.Height = Me.groupCalculatedResults1.Height * ((FileUtils.SEDPIHelperScalePixelsX(108) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(144)) / FileUtils.SEDPIHelperScalePixelsX(100)


                    'group2: from y=15 , height =65, width distance between lists 2 pixels
                    Me.SEListControl5.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl5.Width = Me.groupCalculatedResults2.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl5.Left
                    Me.SEListControl5.Height = Me.groupCalculatedResults2.Height * ((FileUtils.SEDPIHelperScalePixelsX(65) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(92)) / FileUtils.SEDPIHelperScalePixelsX(100)

                    'group2: from y=15 , height =125, width distance between lists 2 pixels
                    Me.SEListControl6.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl6.Width = Me.groupCalculatedResults3.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl6.Left
                    Me.SEListControl6.Height = Me.groupCalculatedResults3.Height * ((FileUtils.SEDPIHelperScalePixelsX(125) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(153)) / FileUtils.SEDPIHelperScalePixelsX(100)

                    'group2: below the strength check text box, height =190, width distance between lists 2 pixels
                    Me.SEListControl7.Top = FileUtils.SEDPIHelperScalePixelsX(7) + Me.txtStrengthCheck.Top + Me.txtStrengthCheck.Height + FileUtils.SEDPIHelperScalePixelsX(5)
                    ' List 7 is placed below the strength text box, 7 plus 5 helper pixels past
                    ' the box's bottom edge, instead of at a fixed top. Its width follows the same
                    ' rule as the other lists, and its height uses the pair 190 of 249.
                    Me.SEListControl7.Width = Me.groupStrengthValidation.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl7.Left
                    Me.SEListControl7.Height = Me.groupStrengthValidation.Height * ((FileUtils.SEDPIHelperScalePixelsX(190) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(249)) / FileUtils.SEDPIHelperScalePixelsX(100)


                    'group3: from y=15 , height =213, width distance between lists 2 pixels
                    Me.SEListControl8.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEListControl8.Width = Me.groupDimensions1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEListControl8.Left
                    Me.SEListControl8.Height = Me.groupDimensions1.Height * ((FileUtils.SEDPIHelperScalePixelsX(213) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(245)) / FileUtils.SEDPIHelperScalePixelsX(100)

                    'group3: from y=15 , height =85, width distance between lists 2 pixels
                    Me.SeListControl9.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SeListControl9.Width = Me.groupDimensions2.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SeListControl9.Left
                    Me.SeListControl9.Height = Me.groupDimensions2.Height * ((FileUtils.SEDPIHelperScalePixelsX(85) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(111)) / FileUtils.SEDPIHelperScalePixelsX(100)

                    'group3: from y=15 , height =65, width distance between lists 2 pixels
                    Me.SeListControl10.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SeListControl10.Width = Me.groupDimensions3.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SeListControl10.Left
                    Me.SeListControl10.Height = Me.groupDimensions3.Height * ((FileUtils.SEDPIHelperScalePixelsX(65) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(96)) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Globals.SetFlatStyleForAllButtons(Me)

                    Globals.SetBackColorForAllTextBoxes(Me)
                End If
            End If
        Catch ex As Exception
            ' The message is shown when Solid Edge is not attached or has alerts turned on.
            If (SEAppObject Is Nothing OrElse SEAppObject.DisplayAlerts = True) Then
                VB.MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' Releasing the references here covers the normal end, the early Exit Sub and the
            ' error path.
            SeDocument = Nothing
            SEAppObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' The guide dialog is first loaded from the current Chains.Guide, with each setting mapped to
    ''' a radio button. Any value not matched by an If test falls to the Else button.
    ''' </summary>
    Private Sub btnOpion_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnOpion.Click
        Dim dlgGuide As New frmChainsGuide

        Try
            'read what is in component at this stage
            If (Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance) Then
                dlgGuide.radioBasedOnCenDist.Checked = True
            Else
                dlgGuide.radioBasedOnNumChainLinks.Checked = True
            End If

            If (Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculatePower) Then
                dlgGuide.radioCalculatePower.Checked = True
            ElseIf (Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateSpeed) Then
                dlgGuide.radioCalculateSpeed.Checked = True
            Else
                dlgGuide.radioCalculateTorque.Checked = True
            End If

            If (Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketTeeth) Then
                dlgGuide.radioBasedOnSprocketTeeth.Checked = True
            Else
                dlgGuide.radioBasedOnTransRatio.Checked = True
            End If

            If (Chains.Guide.NumOfChainLinks = SEERChainsGuide.ChainsNumOfChainLinks.OddOREven) Then
                dlgGuide.radioOddEven.Checked = True
            Else
                dlgGuide.radioEven.Checked = True
            End If

            ' Yes checks the box and No clears it. Locked leaves it as the dialog created it until
            ' the branch below clears and disables it.
            If (Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Yes) Then
                dlgGuide.chkAssemblyRelation.Checked = True
            ElseIf (Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.No) Then
                dlgGuide.chkAssemblyRelation.Checked = False
            End If
            ' In edit mode the checkbox is disabled whatever its value, so the relation cannot be
            ' changed there.
            If (EditFlag = True) Then
                dlgGuide.chkAssemblyRelation.Enabled = False
            Else
                If (Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Locked) Then
                    dlgGuide.chkAssemblyRelation.Checked = False
                    dlgGuide.chkAssemblyRelation.Enabled = False
                End If
            End If

            dlgGuide.ShowDialog()

            ' Only OK copies the dialog back into Chains.Guide; any other result leaves the guide
            ' settings untouched.
            If dlgGuide.DialogResult = Windows.Forms.DialogResult.OK Then

                ' A change of guide settings disables Create, as the list edits and the
                ' service-factor cell do.
                btnCreate.Enabled = False

                If dlgGuide.radioBasedOnCenDist.Checked Then
                    Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnCenterDistance
                End If

                If dlgGuide.radioBasedOnNumChainLinks.Checked Then
                    Chains.Guide.DesignCriteria = SEERChainsGuide.ChainsDesignCriteria.BasedOnChainLinks
                End If

                If dlgGuide.radioCalculatePower.Checked Then
                    Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculatePower
                End If

                If dlgGuide.radioCalculateSpeed.Checked Then
                    Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateSpeed
                End If

                If dlgGuide.radioCalculateTorque.Checked Then
                    Chains.Guide.LoadCalculation = SEERChainsGuide.ChainsLoadCalculation.CalculateTorque
                End If

                If dlgGuide.radioBasedOnSprocketTeeth.Checked Then
                    Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnSprocketTeeth
                End If

                If dlgGuide.radioBasedOnTransRatio.Checked Then
                    Chains.Guide.DesignMethod = SEERChainsGuide.ChainsDesignMethod.BasedOnTransmissionRatio
                End If

                If dlgGuide.radioOddEven.Checked Then
                    Chains.Guide.NumOfChainLinks = SEERChainsGuide.ChainsNumOfChainLinks.OddOREven
                End If

                If dlgGuide.radioEven.Checked Then
                    Chains.Guide.NumOfChainLinks = SEERChainsGuide.ChainsNumOfChainLinks.OnlyEven
                End If

                ' The checkbox first gives Yes or No. Then, on a new design, a disabled checkbox
                ' restores Locked. So Locked survives the round trip: the unchecked box sets No,
                ' and the next test turns it back to Locked.
                If dlgGuide.chkAssemblyRelation.Checked = True Then
                    Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Yes
                ElseIf dlgGuide.chkAssemblyRelation.Checked = False Then
                    Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.No
                End If
                If Not dlgGuide.chkAssemblyRelation.Enabled And Not EditFlag Then
                    Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Locked
                End If

                'call refreshes
                Call LetAddRowValues()
                ' Lists 1 to 6 are rebuilt for the new guide settings; lists 7 to 10 keep their
                ' current content.
                Call BuildSEList1()
                Call BuildSEList2()
                Call BuildSEList3()
                Call BuildSEList4()
                Call BuildSEList5()
                Call BuildSEList6()
            End If

        Catch ex As Exception
            VB.MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            ' The dialog is disposed on every path, including after an error.
            dlgGuide.Dispose()
            dlgGuide = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Each of the first three lists passes the edited cell's item and column handles to its
    ''' Collect routine. On Error Resume Next lets the Refresh still run if collecting fails.
    ''' </summary>
    Private Sub SEListControl1_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEListControl1.DataChanged
        On Error Resume Next
        btnCreate.Enabled = False
        Call CollectSEListControl1(e.hItem, e.hColumn)
        SEListControl1.Refresh()
    End Sub

    Private Sub SEListControl2_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEListControl2.DataChanged
        On Error Resume Next
        btnCreate.Enabled = False
        Call CollectSEListControl2(e.hItem, e.hColumn)
        SEListControl2.Refresh()
    End Sub
    Private Sub SEListControl3_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEListControl3.DataChanged
        On Error Resume Next
        btnCreate.Enabled = False
        Call CollectSEListControl3(e.hItem, e.hColumn)
        SEListControl3.Refresh()
    End Sub


    ''' <summary>
    ''' Opens the service-factor dialog when the clicked row's column 1 cell has the matching cell
    ''' type. Under On Error Resume Next a failing statement is skipped, so the cursor is still
    ''' restored at the end.
    ''' </summary>
    Private Sub SEListControl1_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SEListControl1.OnItemClicked
        On Error Resume Next

        Dim pnItemData, pnItemDataEx As Object
        Dim pnType, pnMask As Object
        Dim hItem, hColumn As Object
        Dim nType As Integer
        Dim SEAppObject As SolidEdge.Framework.Interop.Application
        Dim SeDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        hItem = e.hItem
        hColumn = e.hColumn

        Me.Cursor = Windows.Forms.Cursors.WaitCursor

        btnCreate.Enabled = False
        SEAppObject = GetObject(, "SolidEdge.Application")
        SeDocument = SEAppObject.ActiveDocument


        ' GetItem is asked only for the cell item type of column 1, and only pnType is read
        ' afterwards.
        SEListControl1.GetItem(e.hItem, 1, SELVColFmtMask.SELVColFmtCellItemType, pnMask, Nothing, pnItemData, Nothing, pnType, Nothing, Nothing, Nothing, Nothing, Nothing, pnItemDataEx)
        ' pnType comes back as an Object, so it is converted to text and then to an Integer.
        nType = Convert.ToInt32(Convert.ToString(pnType))

        ' Only a cell type of 8 opens the dialog. Any other value falls straight through to the
        ' cleanup below.
        If (nType <> 8) Then
        Else
            Dim dlgServiceFactor As New frmChainsServiceFactor
            ' The dialog starts with the current service and application factors, and both are
            ' stored back only on OK.
            dlgServiceFactor.ServiceFactor = Chains.ServiceFactorInput
            dlgServiceFactor.ApplicationFactor = Chains.ApplicationFactorInput
            dlgServiceFactor.ShowDialog()
            If dlgServiceFactor.DialogResult = Windows.Forms.DialogResult.OK Then

                btnCreate.Enabled = False


                Chains.ServiceFactorInput = dlgServiceFactor.ServiceFactor
                Chains.ApplicationFactorInput = dlgServiceFactor.ApplicationFactor

                ' The new service factor is written into column 1 as text, passing back the same
                ' cell type read above, before list 1 is rebuilt.
                SEListControl1.SetItem(hItem, 1, 5, 0, 0, Convert.ToString(Chains.ServiceFactorInput), 0, 0, "", 0, 0, 0, 0, Convert.ToInt32(Convert.ToString(pnType)))

                Call BuildSEList1()
            End If
            dlgServiceFactor.Dispose()
        End If

        Me.Cursor = Windows.Forms.Cursors.Default
        pnItemData = Nothing
        pnItemDataEx = Nothing
        pnType = Nothing
        pnMask = Nothing
        hItem = Nothing
        hColumn = Nothing
        SeDocument = Nothing
        SEAppObject = Nothing

        ' Single-row selection is set again and the list redrawn after every click, whether or not
        ' the dialog opened.
        SEListControl1.SingleRowSelection = True
        SEListControl1.Refresh()
    End Sub


    ''' <summary>
    ''' Shows the failure reasons and then returns to TabPage1. Any exception is swallowed without a
    ''' message.
    ''' </summary>
    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        Try
            OpenDisplayFailReasonsForm(True)

            Me.TabControl1.SelectedTab = TabPage1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        Dim SEAppObject As SolidEdge.Framework.Interop.Application = Nothing

        ' The form is hidden before the part is built, and it is closed in Finally whether or not
        ' creation succeeded.
        Call Me.Hide()
        Try
            SEAppObject = GetObject(, "SolidEdge.Application")

            CreatePart()

            ' Only Yes adds assembly relations; No and Locked build the part alone.
            If Chains.Guide.AssemblyRelation = SEERChainsGuide.ChainsAssemblyRelation.Yes Then
                CreateAssemblyRelations()
            End If

        Catch ex As Exception
            If (SEAppObject Is Nothing OrElse SEAppObject.DisplayAlerts = True) Then
                VB.MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            ' Pending window messages run before the close (which disposes the form).
            System.Windows.Forms.Application.DoEvents()

            Try
                ' Close has its own Try so that a failure while closing cannot escape the Finally
                ' block.
                Call Me.Close()
            Catch closeEx As Exception
            End Try

            SEAppObject = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates, then shows the second tab, whose help topic is the calculated-results page.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        Try
            Call Calculate_Results()

            Me.TabControl1.SelectedIndex = 1
        Catch ex As Exception
            VB.MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' The help topic follows the selected tab. A tab index other than 0, 1 or 2 opens no
            ' help.
            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_DesignTab.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_CalcResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "Sprockets_CalcDim.htm")
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Sets CurrentDimension from this button's Checked state and rebuilds only lists 9 and 10,
    ''' which sit in the dimension groups. Create is left as it is.
    ''' </summary>
    Private Sub radioMin_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioMin.Click
        If (radioMin.Checked = True) Then
            Chains.CurrentDimension = SEERChains.ChainDimensionType.CurrentDimensionIsMin
        Else
            Chains.CurrentDimension = SEERChains.ChainDimensionType.CurrentDimensionIsMax
        End If

        Call BuildSEList9()
        Call BuildSEList10()

    End Sub

    ''' <summary>
    ''' Same as radioMin_Click with Max and Min swapped, so either button leaves Chains in the same
    ''' state.
    ''' </summary>
    Private Sub radioMax_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles radioMax.Click
        If (radioMax.Checked = True) Then
            Chains.CurrentDimension = SEERChains.ChainDimensionType.CurrentDimensionIsMax
        Else
            Chains.CurrentDimension = SEERChains.ChainDimensionType.CurrentDimensionIsMin
        End If

        Call BuildSEList9()
        Call BuildSEList10()

    End Sub

End Class
End Namespace
