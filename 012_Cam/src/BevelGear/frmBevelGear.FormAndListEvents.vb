Option Strict Off
Option Explicit On
Imports SEERCommon

Namespace BevelGear
Partial Friend Class frmBevelGear
    Inherits System.Windows.Forms.Form

#Region "Variable declaration"
    ''variables declaration

#End Region

    Private Sub frmBevelGear_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try

            '19 Sep 2018 - UOM File Changes
            'This variable is used to check whether BevelGear_load() has been already entered or not.
            'Note that this function is being called from three different places (else part.)

            loadStatus = 0

            ' Created first, because the later load steps work on this object.
            BevelGear = New SEERBevelGear
            'this object will hold all forms intialization that common in all bevel gear forms

            '*******************begin:Regional Settings****

            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")

            '*********************end:Regional Settings*****
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

            MapStrings() 'to load strings in memory

            ' Both the pinion and the gear start with the same modulus of elasticity, 206000.
            modOfElasticityP = 206000
            modOfElasticityG = 206000

            ' An ID of zero means no material is selected yet.
            mat1ID = 0
            mat2ID = 0
            'material ID is zero, thus nothing selected initially

            If loadStatus = 2 Then 'It is possible that error occured and 'cancel' message was displayed 
                'therefore, terminate load event
                Dispose(True) 'Terminate successfully
                Exit Sub

            End If

            ' In edit mode the inputs come from the document's properties and the button reads as
            ' an update. Otherwise they come from the last saved command.
            If EditFlag Then


                Get_SEProperties()
                btnCreate.Text = CaptionUpdate

                ' Checked again after reading the document properties, since a value of 2 at this
                ' point means the load must stop.
                If loadStatus = 2 Then
                    Dispose(True)
                    Exit Sub
                End If
            Else

                Dim bValidData As Boolean = True
                ' seperate_Data runs only if bValidData is still True after Get_LastCommand.
                Dim Index As Integer = 3


                Dim obj As SEERCommon.SEERIOProperties = New SEERCommon.SEERIOProperties
                obj.Get_LastCommand(tempData, Index, bValidData)

                If bValidData = True Then _
                  seperate_Data(tempData)
                'this procedure takes data from last saved file and separate it into input variables

            End If
            'EditFlag is true if command is ran to edit a gear
            'and false if it's ran to create a new gear from the scratch

            rado = dbObj.OpenConnection(stdChoosen)
            'create and open connection with SEERData database

            If IsNothing(rado) Then
                'if connection failed to open give error message and exit
                MsgBox(errDatabase, MsgBoxStyle.Critical, Text)
                Dispose(True)
                Exit Sub
            End If

            ' The document's units are read before the lists are built and the first calculation
            ' runs.
            BevelGear.UOM.GetActiveDocumentUOM()

            GuideOkClickedFlag = 0

            ' Row values are set before the input lists are built from them.
            LetAddRowValues()

            buildSElist1()
            buildSElist2()
            buildSEStrengthCheck()
            buildSEForces()
            buildSEBasicDimensions()
            buildSELGeneralResults()

            ' Runs the calculation at load so the result lists are filled before the form shows.
            ' Its handler reports any exception without rethrowing, so a failed calculation does not stop the load.
            ' It also selects tab 1, which is why tab 0 is selected again further down.
            btnCalculate_Click(btnCalculate, New System.EventArgs()) 'Readings equations
            'This operation must be done before the relations are added in to it

            If BevelGear.Guide.StrengthCalculation = 0 Then
                ' Advanced options are available only when a strength calculation is selected.
                btnAdvanced.Enabled = False
            Else
                btnAdvanced.Enabled = True

            End If

            ' With no path, GetObject attaches to the running Solid Edge instance. If none is
            ' running it throws, and the load ends in the Catch below.
            objApp = GetObject(, "SolidEdge.Application")
            objDoc = objApp.ActiveDocument

            ' Only on a load that has not finished yet, so the starting document type and count
            ' are taken once and stay as they were at the start.
            If loadStatus = 0 Then 'document load time 
                '19 Sep 2018 - UOM File Changes
                'Note that MyStartDocType and MyStartDocCount will be used in the frmNewpart.frm form.
                'MyStartDocCount is being used for Solid Edge active document counting so that the new file
                'loaded will have something like parts1, part2 etc number of strings and sets accordingly.
                'these information is used for unloading and then reloading the file with new UOM selections.
                'the current values are stored into these variable so that when UOM reload,
                'these old values have some meaning for comparison purpose in frmNewpart.frm

                MyStartDocType = objApp.ActiveDocumentType
                MyStartDocCount = objApp.Documents.Count

                If (objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument) _
                       Or (objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) Then

                    ' An assembly with an empty path has never been saved; the load stops here
                    ' instead of going on.
                    If objDoc.Path = "" Then
                        'Throwing a customized error message sicne we want to exit
                        MsgBox(assemblybeginErr, MsgBoxStyle.Critical, Text)

                        Dispose()
                        Exit Sub

                    End If

                End If
            End If

            ' Marks the load as finished; a later load skips the first-load steps above.
            loadStatus = 1

            ' Enter runs the calculation and Esc triggers the Cancel button.
            AcceptButton = btnCalculate
            CancelButton = btnCancel

            TabControl1.SelectTab(0)

            btnCalculate.Select()

            '******************************************************************
            ' DPI ADJUSTMENTS BEGIN
            '******************************************************************

            SEList1.Width = frmInput1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SEList1.Left
            ' The scale factors cancel out, so the list gets about 192/227 of the group box
            ' height, e.g. a 454 px box gives a 384 px list. The width leaves a scaled 2 x Left
            ' margin, keeping the list clear of both sides.
            SEList1.Height = CInt((frmInput1.Height * ((FileUtils.SEDPIHelperScalePixelsX(192) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(227))) / FileUtils.SEDPIHelperScalePixelsX(100))

            SEList2.Width = frmInput2.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SEList2.Left
            SEList2.Height = CInt((frmInput2.Height * ((FileUtils.SEDPIHelperScalePixelsX(192) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(227))) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELGeneralResults.Width = frmGeneralResults.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELGeneralResults.Left
            ' Same scheme with a 362/385 share of the group box height.
            SELGeneralResults.Height = CInt((frmGeneralResults.Height * ((FileUtils.SEDPIHelperScalePixelsX(362) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(385))) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELForces.Width = GroupBoxForces.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELForces.Left
            ' Same scheme with a 171/200 share of the group box height.
            SELForces.Height = CInt((GroupBoxForces.Height * ((FileUtils.SEDPIHelperScalePixelsX(171) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(200))) / FileUtils.SEDPIHelperScalePixelsX(100))

            ' Kept as wide as the forces list so both lists line up.
            SELStrengthCheck.Width = SELForces.Width
            ' About 110/170 of GroupBox1's height, e.g. 340 px gives 220 px.
            SELStrengthCheck.Height = CInt(((GroupBox1.Height * (FileUtils.SEDPIHelperScalePixelsX(110) * FileUtils.SEDPIHelperScalePixelsX(100))) / FileUtils.SEDPIHelperScalePixelsX(170)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELBasicDimensions.Width = GroupBoxBasicDimensions.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELBasicDimensions.Left
            ' Same scheme with a 234/268 share of the group box height.
            SELBasicDimensions.Height = CInt((GroupBoxBasicDimensions.Height * ((FileUtils.SEDPIHelperScalePixelsX(234) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(268))) / FileUtils.SEDPIHelperScalePixelsX(100))

            SEList1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SEList2.Top = FileUtils.SEDPIHelperScalePixelsX(15)

            SELGeneralResults.Top = FileUtils.SEDPIHelperScalePixelsX(15)

            SELForces.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' Placed a scaled 7 px below the text box, not at the fixed top used by the other
            ' lists.
            SELStrengthCheck.Top = FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height

            SELBasicDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)

            '******************************************************************
            ' DPI ADJUSTMENTS END
            '******************************************************************

            'Set the frame form colors
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception

            'Have to give a message because dispose() terminates the form and does not check for other functionality
            'which does not let Form_Load end successfully

            If objApp Is Nothing OrElse objApp.DisplayAlerts Then
                ' The message shows only when alerts are on, or when the application was never
                ' reached, so the add-in stays quiet when alerts are off.
                MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
            End If

        Finally
            'UPGRADE_NOTE: Object objApp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objApp = Nothing
            objDoc = Nothing
        End Try
    End Sub

    Private Sub frmBevelGear_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed

        ' The connection is closed and disposed only if it is open.
        If Not IsNothing(rado) Then
            If rado.State = ConnectionState.Open Then   'if connection open
                rado.Close()                            'close it
                rado.Dispose()
            End If
        End If

        Try
            ' Errors from closing the shared connection are ignored so that the cleanup below
            ' still runs.
            dbObj.CloseConnection1()
            rado = Nothing
        Catch ex As Exception

        End Try
        dbObj = Nothing
        rado = Nothing
        regionalObj = Nothing
        BevelGear = Nothing
        Dispose(True)

    End Sub

    Private Sub btnHelp_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            ' Help topic by tab; any other tab index shows no help.
            Select Case TabControl1.SelectedIndex

                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "bgear_calculate1.htm")
            End Select
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    Private Sub ShowHtmlHelp(ByVal ChmHelpFileName As String, ByVal HtmlTopicFileName As String)
        SEERCommon.SEERHelp.ShowHtmlHelp(Me, ChmHelpFileName, HtmlTopicFileName)
    End Sub


    Private Sub SEList1_DataChanged(ByVal eventSender As System.Object, ByVal eventArgs As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEList1.DataChanged

        Try
            CollectSEList1(eventArgs.hItem, eventArgs.hColumn)

            ' Any edit disables Create, so parts are not built from inputs that have not been
            ' recalculated.
            btnCreate.Enabled = False
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try

    End Sub


    Private Sub SEList2_DataChanged(ByVal eventSender As System.Object, ByVal eventArgs As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEList2.DataChanged

        Try
            CollectSEList2(eventArgs.hItem, eventArgs.hColumn)

            ' Same rule as the first list: any edit disables Create.
            btnCreate.Enabled = False
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    Private Sub SEList1_OnItemClicked(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SEList1.OnItemClicked

        Try
            Dim str_item As Integer
            Dim var2 As Object
            Dim var3 As Object

            Dim ItemX As Object = e.hItem
            Dim ColumnX As Object = e.hColumn
            Dim Focus As Object

            Dim GlobalID As Object

            Focus = 0

            SEList1.GetItem(ItemX, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, Focus, Nothing, var2, Nothing, GlobalID, Nothing, Nothing, Nothing, Nothing, Nothing, var3)

            'Finding Item focus
            str_item = Convert.ToInt32(Convert.ToString(GlobalID))

            ' Only the row with GlobalID 10 opens the application factor dialog. The answer is
            ' validated against the current factor before it is written back formatted.
            If (str_item = 10) Then
                Dim displayAFValue As New SEERCommon.SEERDisplayForms("DTSEERV19")

                Dim nApplication_Factor_Answer As Double = displayAFValue.DisplayServiceFactor(Font_Name, Font_Size, AppFactorFormCaption, AppFactorLabel, AppFactorLabelDrivingMachine, AppFactorLabelDrivenMachine, AppFactorOption1, AppFactorOption2, AppFactorOption3, AppFactorOption4, btnOkCaption, btnHelpCaption, "SEER_Help.chm", "bgear_design.htm", BevelGear.ApplicationFactor)
                BevelGear.ApplicationFactor = regionalObj.Get_ValidLocalValue(BevelGear.ApplicationFactor, nApplication_Factor_Answer, "")
                SEList1.SetItem(ItemX, 1, 5, 0, 0, regionalObj.FormatNumber(BevelGear.ApplicationFactor, ""), 0, 0, "", 0, 0, 0, 0, GlobalID)
                SEList1.Refresh()

                ' A changed factor also disables Create.
                btnCreate.Enabled = False
            End If

            'UPGRADE_NOTE: Object var2 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            var2 = Nothing
            'UPGRADE_NOTE: Object var3 may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            var3 = Nothing
            Focus = Nothing

            'UPGRADE_NOTE: Object GlobalID may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            GlobalID = Nothing
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    Private Sub btnDisplayFailuerForm_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDisplayFailuerForm.Click
        ' Afterwards the input tab is shown again and focus goes back to Calculate.
        OpenDisplayFailReasonsForm(True)
        TabControl1.SelectTab(0)
        btnCalculate.Focus()
    End Sub

    ''' <summary>
    ''' F1 opens the same topics as the Help button.
    ''' </summary>
    Private Sub frmBevelGear_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Try
            Select Case TabControl1.SelectedIndex

                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "bgear_design.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "bgear_calculate.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "bgear_calculate1.htm")
            End Select
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try
    End Sub

    Private Sub btnCalculate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCalculate.Click
        'When Calculate Button is clicked
        'get the input from the SEList1 Box and SEList2 box and pass to the Initialize part of SEERBevelGear

        Try
            ' Must run before the result lists are rebuilt, since they show its results.
            Calculate()

            buildSELGeneralResults()
            buildSEBasicDimensions()
            buildSEStrengthCheck()
            buildSEForces()

            ' Shows the results tab after a calculation.
            TabControl1.SelectTab(1)
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
        End Try

    End Sub


    Private Sub btnCreate_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles btnCreate.Click
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim strFiles(1) As String

        ' The form is hidden while the parts and assembly are created.
        Me.Hide()

        Try
            objApp = GetObject(, "SolidEdge.Application")
            ' strFiles has two slots, 0 and 1. The same array is passed on to build the assembly,
            ' so the part step must run first.
            CreatePart(strFiles)

            CreateAssemblyRelations(strFiles)
        Catch ex As Exception
            If objApp Is Nothing OrElse objApp.DisplayAlerts Then
                MsgBox(errCheckInput, MsgBoxStyle.Information, Text)
            End If
        Finally
            'Doevents added here instead of a windows message loop because 
            'the form does not close if  propertypages/wizard have exited
            System.Windows.Forms.Application.DoEvents()

            'UPGRADE_NOTE: Object objApp may not be destroyed until it is garbage collected. Click for more: 'ms-help://MS.VSCC.v90/dv_commoner/local/redirect.htm?keyword="6E35BFF6-CD74-4B09-9689-3E1A43DF8969"'
            objApp = Nothing
        End Try

        Try
            ' The form closes whether or not creation succeeded. Errors while closing are ignored.
            Close()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CreateAssemblyRelations(ByVal strFiles() As String)

        Dim objAssemModeler As New SEERModel.clsSpurGearModel
        Dim nPinionRPM As Double = BevelGear.DesiredGearRatio

        System.Windows.Forms.Application.DoEvents()
        objAssemModeler.Rse_BEVELGearAssembly(strFiles, nPinionRPM, BevelGear.ShaftAngle, BevelGear.NumberOfTeethP, BevelGear.NumberOfTeethG, EditFlag)

        nPinionRPM = 0

    End Sub

End Class
End Namespace
