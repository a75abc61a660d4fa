' Drives the spur gear dialog through its life: loading, input changes, recalculation and closing.
' Loading creates the regional and database helpers, restores data from the part being edited or
' from the last command, opens the connection in rado, fills the input lists, runs one calculation
' and sizes the result lists. Editing a cell in either input list stores the value and disables
' btnCreate. btnCalculate_Click recalculates, rebuilds the result lists and adds or removes the
' fourth tab. Closing releases rado, dbObj, regionalObj, regObj and SpurGear, which all handlers
' share.
Imports SolidEdge
Imports SEERCommon
Namespace SpurGear
Partial Friend Class frmSpurGear
    Inherits System.Windows.Forms.Form

    Private Sub frmSpurGear_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        ' Only a connection that exists and is open is closed and disposed here; a closed one is
        ' left alone.
        If IsNothing(rado) = False Then
            If rado.State = ConnectionState.Open Then
                rado.Close()
                rado.Dispose()
            End If
        End If
        ' Any exception from CloseConnection1 is swallowed so closing goes on, but then rado =
        ' Nothing is skipped because it follows the call inside the Try.
        Try
            dbObj.CloseConnection1()
            rado = Nothing
        Catch ex As Exception
        End Try
        ' The shared helpers are cleared before Dispose(True), so no handler can reach them after
        ' the form is gone.
        regionalObj = Nothing
        dbObj = Nothing
        regObj = Nothing
        SpurGear = Nothing
        Dispose(True)
    End Sub
    ''' <summary>
    ''' Formloadin yhteydessä luokat asetetaan muuttujiin
    ''' </summary>
    Private Sub frmSpurGear_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Declared outside the Try so that the Catch and Finally blocks can test and clear them.
        Dim Application As SolidEdge.Framework.Interop.Application
        Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Both helpers are built with the same key before anything else, because MapStrings,
            ' the database steps and the list builders depend on them.
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            ' loadStatus starts at 0. A value of 2 after MapStrings or Get_SEProperties is treated
            ' as a failed load and disposes the form. It is set to 1 only after the input lists
            ' and the first calculation succeed.
            loadStatus = 0
            MapStrings()
            ' Both gears start with modulus 206000 and material ids 0, before any restored data is
            ' applied.
            modOfElasticityP = 206000
            modOfElasticityG = 206000
            mat1ID = 0
            mat2ID = 0
            If loadStatus = 2 Then
                Dispose(True)
            Else
                ' When editing, the properties come from the existing part and the create button
                ' gets the update caption. Otherwise the last command is requested with Op 2, and
                ' only a True retPlanetOf marks a restore and splits tempData into fields.
                If EditFlag Then
                    Get_SEProperties()
                    SpurGear.LastCommandLoad = True
                    btnCreate.Text = CaptionUpdate
                    If loadStatus = 2 Then
                        Dispose(True)
                        Exit Sub
                    End If
                Else
                    Dim retPlanetOf As Boolean = True
                    Dim Op As Integer = 2
                    Dim seVar As New SEERIOProperties
                    seVar.Get_LastCommand(tempData, Op, retPlanetOf)
                    If retPlanetOf = True Then
                        SpurGear.LastCommandLoad = True
                        seperate_Data(tempData)
                    Else
                        SpurGear.LastCommandLoad = False
                    End If
                End If
                ' A Nothing connection shows the database error and disposes the form, so none of
                ' the lists below are built.
                rado = dbObj.OpenConnection(stdChoosen)
                If IsNothing(rado) = True Then
                    MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text) 'Database opening error
                    Dispose(True)
                Else
                    ' The order matters: the document units are read, then the rows and both input
                    ' lists are built, and then btnCalculate_Click runs directly so results exist.
                    ' That call also switches to tab 1 and manages the fourth tab; SelectTab(0)
                    ' below brings back the first tab.
                    Call SpurGear.UOM.GetActiveDocumentUOM()

                    Call LetAddRowValues()
                    Call buildSElist1()
                    Call buildSElist2()
                    btnCalculate_Click(btnCalculate, New System.EventArgs)

                    ' The advanced button is usable only when the guide asks for Advanced strength
                    ' calculation.
                    If SpurGear.Guide.StrengthCalculation = SEERSpurGuide.SpurStrengthCalulation.Advanced Then
                        btnAdvanced.Enabled = True
                    Else
                        btnAdvanced.Enabled = False
                    End If

                    ' GetObject with no path attaches to the running Solid Edge instance. If none
                    ' is running it raises an error, which the Catch below handles.
                    Application = GetObject(, "SolidEdge.Application")
                    Document = Application.ActiveDocument

                    MyStartDocType = Application.ActiveDocumentType
                    MyStartDocCount = Application.Documents.Count

                    ' Normal and synchronous assemblies must already be saved, which is shown by a
                    ' non-empty Path. An unsaved one shows an error, closes the connection and
                    ' disposes the form. A saved assembly in a new design gets AssemblyRelation
                    ' Yes, while editing keeps the stored value. Any other document type is forced
                    ' to Locked.
                    If Application.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or Application.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                        If Document.Path = "" Then
                            MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text) 'Kokoonpanon täytyy olla talletettuna
                            rado.Close()
                            rado.Dispose()
                            Dispose(True)
                            Document = Nothing
                            Application = Nothing
                            Exit Sub
                        End If
                        If EditFlag = False Then
                            SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Yes
                        End If
                    Else
                        SpurGear.Guide.AssemblyRelation = SEERSpurGuide.SpurAssemblyRelations.Locked
                    End If

                    ' The result lists are built again here, after the assembly relation has been
                    ' settled.
                    loadStatus = 1
                    Call buildSELGeneralResults()
                    Call buildSEBasicDimensions()
                    Call buildSEStrengthCheck()
                    Call buildSEForces()

                    ' Enter runs the calculation, Esc cancels, and the dialog opens on the first
                    ' tab.
                    Me.AcceptButton = btnCalculate
                    Me.CancelButton = btnCancel
                    Me.TabControl1.SelectTab(0)
                    btnCalculate.Select()

                    ' Each list's width is its group width minus twice its scaled left offset,
                    ' which gives equal margins on both sides. Height keeps a fixed ratio of the
                    ' group. For example, if the scaling helper returns its argument unchanged, a
                    ' group 223 pixels high gives 223*(193*100/223)/100 = 193 pixels for SEList1.
                    Me.SEList1.Width = Me.groupBoxDesignPara1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEList1.Left
                    Me.SEList1.Height = (Me.groupBoxDesignPara1.Height * (FileUtils.SEDPIHelperScalePixelsX(193) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(223))) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Me.SEList2.Width = Me.groupBoxDesignPara2.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SEList2.Left
                    Me.SEList2.Height = (Me.groupBoxDesignPara2.Height * (FileUtils.SEDPIHelperScalePixelsX(193) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(223))) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Me.SELGeneralResults.Width = Me.frmGeneralResults.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SELGeneralResults.Left
                    Me.SELGeneralResults.Height = (Me.frmGeneralResults.Height * (FileUtils.SEDPIHelperScalePixelsX(351) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(383))) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Me.SELStrengthCheck.Width = Me.GroupBox1.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SELStrengthCheck.Left
                    Me.SELStrengthCheck.Height = (Me.GroupBox1.Height * (FileUtils.SEDPIHelperScalePixelsX(108) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(170))) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Me.SELForces.Width = Me.GroupBoxForces.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SELForces.Left
                    Me.SELForces.Height = (Me.GroupBoxForces.Height * (FileUtils.SEDPIHelperScalePixelsX(172) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(209))) / FileUtils.SEDPIHelperScalePixelsX(100)

                    Me.SELBasicDimensions.Width = Me.GroupBoxBasicDimensions.Width - FileUtils.SEDPIHelperScalePixelsX(2) * Me.SELBasicDimensions.Left
                    Me.SELBasicDimensions.Height = (Me.GroupBoxBasicDimensions.Height * (FileUtils.SEDPIHelperScalePixelsX(231) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(268))) / FileUtils.SEDPIHelperScalePixelsX(100)
                    Me.SEList1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SEList2.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SELGeneralResults.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    ' Unlike the other lists, which sit at a fixed scaled top of 15, the strength
                    ' list is placed 7 scaled pixels below txtStrengthCheck.
                    Me.SELStrengthCheck.Top = (FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height)
                    Me.SELForces.Top = FileUtils.SEDPIHelperScalePixelsX(15)
                    Me.SELBasicDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)

                    ' Applied last, so it covers every control the form holds once loading is
                    ' done.
                    SetFlatStyleForAllButtons(Me)
                    SetBackColorForAllTextBoxes(Me)

                End If
            End If
        Catch ex45 As Exception
            ' The message appears when Solid Edge was never reached or when its alerts are on.
            ' With DisplayAlerts off, a load failure is silent.
            If IsNothing(Application) OrElse Application.DisplayAlerts Then
                MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text) 'Something went wrong
            End If
        Finally

            ' Finally also runs on the Exit Sub paths above, so the COM references are always
            ' released.
            Application = Nothing
            Document = Nothing

        End Try
    End Sub

    ''' <summary>
    ''' Ohjaushelp
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        ' The help topic follows the selected tab. Indexes other than 0 to 2, such as the fourth
        ' tab, open nothing.
        Try
            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "sgear_design.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "sgear_calculate.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "sgear_calculate1.htm")
            End Select

        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text) 'Something went wrong
        End Try
    End Sub

    ''' <summary>
    ''' Tämä metodi suoritetaan aina datan muutoksen yhteydessä
    ''' </summary>
    Private Sub SEList1_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEList1.DataChanged
        ' CollectSEList1 stores the edited cell of the given item and column. Create is disabled
        ' because the shown results no longer match the inputs. Hiding and showing the list makes
        ' it redraw.
        Try
            CollectSEList1(e.hItem, e.hColumn)
            btnCreate.Enabled = False
            SEList1.Visible = False
            SEList1.Visible = True
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text) 'Something went wrong
        End Try
    End Sub

    Private Sub SEList1_OnItemClicked(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_OnItemClickedEvent) Handles SEList1.OnItemClicked
        ' Any runtime error in this handler, such as Solid Edge not running or text that cannot be
        ' parsed, is skipped and execution moves to the next statement.
        On Error Resume Next
        Dim hItemClicked As Object = e.hItem
        Dim hColClicked As Object = e.hColumn

        Dim userData As Object
        Dim hItemData As Object
        Dim hColumnData As Object
        Dim retPropertyID As Object
        Dim retTextLen As Object = Nothing
        Dim retImage As Object = Nothing
        Dim retFontBold As Object = Nothing
        Dim retFontItalic As Object = Nothing
        Dim retFontUnderline As Object = Nothing
        Dim retFontColor As Object = Nothing
        Dim retTooltipText As Object = Nothing
        ' GetItem fills its ByRef arguments from column 1 of the clicked row. Only retPropertyID
        ' is used, and it picks which dialog opens.
        Call SEList1.GetItem(hItemClicked, 1, SELISTCTRLXLib.SELVColFmtMask.SELVColFmtCellItemType, hColumnData, retTextLen, userData, retImage, retPropertyID, retFontBold, retFontItalic, retFontUnderline, retFontColor, retTooltipText, hItemData)
        Select Case Convert.ToInt32(Convert.ToString(retPropertyID))

            ' The service factor dialog opens with the current ApplicationFactor.
            ' Get_ValidLocalValue, given the current and returned values, sets the new factor,
            ' which is then formatted back into column 1.
            Case 10
                Dim afac As New SEERDisplayForms("DTSEERV19")
                Dim Value As Double
                Value = afac.DisplayServiceFactor(Font_Name, Font_Size, AppFactorFormCaption, AppFactorLabel, AppFactorLabelDrivingMachine, AppFactorLabelDrivenMachine, AppFactorOption1,
AppFactorOption2, AppFactorOption3, AppFactorOption4, AppFactorBtnOk, AppFactorBtnHelp, "SEER_Help.chm", "sgear_design.htm", Me.SpurGear.ApplicationFactor)
                Me.SpurGear.ApplicationFactor = regionalObj.Get_ValidLocalValue(Me.SpurGear.ApplicationFactor, Value, "")
                SEList1.SetItem(hItemClicked, 1, 5, Nothing, Nothing, CStr(regionalObj.FormatNumber(Me.SpurGear.ApplicationFactor, "")), Nothing, Nothing, "", 0, 0, Nothing, 0, retPropertyID)
                afac = Nothing
                SEList1.Refresh()
                btnCreate.Enabled = False

            ' The stiffness dialog is filled with six lengths formatted in the document's length
            ' units at LengthPrecision. The slider position and picture both come from
            ' PMCSliderValue, used as the image list index.
            Case 11

                Dim Form1 As New frmSpurGearKDiagram

                Dim Application As SolidEdge.Framework.Interop.Application
                Dim Document As SolidEdge.Framework.Interop.SolidEdgeDocument

                Application = GetObject(, "SolidEdge.Application")
                Document = Application.ActiveDocument

                Form1.txtPitchOfBearingP.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.PitchOfBearingP, Me.SpurGear.UOM.LengthPrecision)
                Form1.txtPitchOfBearingG.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.PitchOfBearingG, Me.SpurGear.UOM.LengthPrecision)
                Form1.txtMoveFromShaftCenterP.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.MoveFromShaftCenterP, Me.SpurGear.UOM.LengthPrecision)
                Form1.txtMoveFromShaftCenterG.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.MoveFromShaftCenterG, Me.SpurGear.UOM.LengthPrecision)
                Form1.txtMediumShaftDiaP.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.MediumShaftDiaP, Me.SpurGear.UOM.LengthPrecision)
                Form1.txtMediumShaftDiaG.Text = Document.UnitsOfMeasure.FormatUnit(1, Me.SpurGear.MediumShaftDiaG, Me.SpurGear.UOM.LengthPrecision)

                Form1.TrackBar1.Value = PMCSliderValue
                Form1.Image1.Image = Form1.ImageList1.Images(PMCSliderValue)
                Form1.mLengthPrecision = Me.SpurGear.UOM.LengthPrecision
                Dim ConstValue As Double
                ConstValue = 0

                If Form1.ShowDialog() = DialogResult.OK Then

                    btnCreate.Enabled = False
                    ' The constant depends on how far the slider sits below its maximum. At the
                    ' maximum, 0 gives 0.8, one step below gives -0.8, two gives 1.33, three gives
                    ' -0.6 and four gives -1. Any larger distance leaves 0.
                    Select Case (Form1.TrackBar1.Maximum - Form1.TrackBar1.Value)
                        Case 0
                            ConstValue = 0.8
                        Case 1
                            ConstValue = -0.8
                        Case 2
                            ConstValue = 1.33
                        Case 3
                            ConstValue = -0.6
                        Case 4
                            ConstValue = -1
                    End Select

                    ' The lengths are parsed back through the same units only when OK is pressed.
                    ' Cancel keeps the earlier values.
                    Me.SpurGear.PitchOfBearingP = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtPitchOfBearingP.Text)
                    Me.SpurGear.PitchOfBearingG = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtPitchOfBearingG.Text)
                    Me.SpurGear.MoveFromShaftCenterP = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtMoveFromShaftCenterP.Text)
                    Me.SpurGear.MoveFromShaftCenterG = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtMoveFromShaftCenterG.Text)
                    Me.SpurGear.MediumShaftDiaP = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtMediumShaftDiaP.Text)
                    Me.SpurGear.MediumShaftDiaG = Document.UnitsOfMeasure.ParseUnit(1, Form1.txtMediumShaftDiaG.Text)

                    ' MountingConstant is assigned on every OK, even when the slider distance
                    ' matched no case and the value is 0.
                    Me.SpurGear.MountingConstant = ConstValue

                End If
                ' The cell is rewritten after both OK and Cancel, with the localised minus sign
                ' changed to a plain minus. Create is disabled only on OK.
                SEList1.SetItem(hItemClicked, 1, 5, Nothing, Nothing, regionalObj.Convert_LocalisedNegativeSignToMinus(CStr(regionalObj.FormatNumber(Me.SpurGear.MountingConstant, ""))), Nothing, Nothing, "", 0, 0, Nothing, 0, retPropertyID)
                SEList1.Refresh()

                Application = Nothing
                Document = Nothing
                Form1.Dispose()
                Form1 = Nothing

        End Select
        userData = Nothing
        hItemData = Nothing
        hColumnData = Nothing
        retPropertyID = Nothing
    End Sub

    ''' <summary>
    ''' Same handling as SEList1: store the edited cell, disable create and force a redraw.
    ''' </summary>
    Private Sub SEList2_DataChanged(ByVal sender As Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SEList2.DataChanged
        Try
            CollectSEList2(e.hItem, e.hColumn)
            btnCreate.Enabled = False
            SEList2.Visible = False
            SEList2.Visible = True
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text) 'Something went wrong
        End Try
    End Sub

    ''' <summary>
    ''' Also called directly from the form load. Calculate runs first, so the four result lists and
    ''' SEList2 are rebuilt from fresh values before tab 1 is shown.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        Try
            Call Calculate()

            Call buildSELGeneralResults()
            Call buildSEBasicDimensions()
            Call buildSEStrengthCheck()
            Call buildSEForces()

            Call buildSElist2()
            Me.TabControl1.SelectTab(1)
            ' Without advanced calculations, an existing fourth tab is disposed and BCLS reset
            ' before Add_TabPages rebuilds it. If there are fewer than four tabs and BCLS is True,
            ' the control at index 3 inside TabControl1's fourth child is disposed first. With
            ' advanced calculations, the fourth tab is only removed and nothing is added.
            If SpurGear.Guide.AdvancedCalculations = SEERSpurGuide.SpurAdvancedCalculations.No Then
                If TabControl1.TabPages.Count = 4 Then
                    BCLS = False
                    Me.TabControl1.TabPages.Item(3).Dispose()
                    Call Add_TabPages()
                Else
                    If BCLS = True Then
                        Me.TabControl1.Controls(3).Controls.item(3).dispose()
                    End If
                    Call Add_TabPages()
                End If
            Else
                If TabControl1.TabPages.Count = 4 Then
                    BCLS = False
                    Me.TabControl1.TabPages.Item(3).Dispose()
                End If
            End If
            ' Reached only if every step above succeeded. An exception leaves LastCommandLoad
            ' unchanged.
            Me.SpurGear.LastCommandLoad = False
        Catch ex As Exception
            MsgBox(errCheckInput, MsgBoxStyle.Information, Me.Text) 'Something went wrong
        End Try
    End Sub
End Class
End Namespace
