' Handles the beam-design form's lifecycle and user input: loading defaults or earlier data,
' sizing the grids, editing supports and loads, running the calculation, creating the part in
' Solid Edge, and dragging a position slider over the result graphs. Load builds the model object
' mBeams, the database connection and the grids. Activated then creates the off-screen bitmaps
' that later beam redraws paint into. Each support or load edit changes mBeams first, re-sorts it,
' rebuilds the matching grid, and redraws the beam bitmap before copying it to pictureBeam. The
' mouse handlers share the MoveSlider flag, so only a drag that starts inside the span moves the
' slider, and FormClosed releases the connection and objects Load created.
Imports SEERCommon
Imports PriteRa
Imports SEERModel


Namespace Beam
Partial Friend Class frmBeams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs its body once per form instance, on the first activation. grBeam and bmpBeam do not
    ''' exist before that, and later beam redraws in this form draw into them.
    ''' </summary>
    Private Sub frmBeams_Activated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Me.Activated
        Static bFirstTimeActivated As Boolean = False
        If bFirstTimeActivated = False Then
            ' The picture boxes' screen graphics only supply the resolution for the bitmaps and
            ' are released at once. The bitmaps take the whole form's Width and Height rather than
            ' a picture box's size.
            Using gBeam As Graphics = pictureBeam.CreateGraphics, gGraphs As Graphics = pictureGraph.CreateGraphics
                bmpBeam = New System.Drawing.Bitmap(Me.Width, Me.Height, gBeam)
                bmpGraphs = New System.Drawing.Bitmap(Me.Width, Me.Height, gGraphs)
            End Using
            ' These Graphics objects stay alive in the form's fields, so StartBeamGraphics paints
            ' into the bitmaps through them rather than onto the screen.
            grBeam = Graphics.FromImage(bmpBeam)
            grGraphs = Graphics.FromImage(bmpGraphs)
            bFirstTimeActivated = True
            ' Draws the beam for the current load and support into bmpBeam, adds the axes, then
            ' copies the finished bitmap to the screen in one step. The same sequence follows each
            ' successful support or load change below.
            modGraphics.StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
            DrawXYZAxisOnBeam()
            Using g As Graphics = pictureBeam.CreateGraphics()
                g.DrawImage(bmpBeam, 0, 0)
            End Using
            pictureBeam.Refresh()
        End If

    End Sub

    ''' <summary>
    ''' loadStatus tracks how far loading got: 0 while loading, 2 when a setup step asks to abort, 1
    ''' once every step passed, and -1 after an unexpected exception.
    ''' </summary>
    Private Sub frmBeams_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        mUOM = New SEERCommon.SEERUnitOfMeasureClass("DTSEERV19")
        Dim myApp As SolidEdge.Framework.Interop.Application
        Dim myDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            loadStatus = 0

            ' Enter runs the calculation and Esc triggers the cancel button.
            CancelButton = btnCancel
            AcceptButton = btnCalculate

            mBeams = New Beam.SEERBeams

            regionalObj = New SEERCommon.SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERCommon.SEERDataBaseClass("DTSEERV19")

            'assign the variables for beam properties

            MaterialIndex = 0

            ' Default beam properties are set before MapStrings, Get_SEProperties and
            ' Separate_Data run, so any values those calls assign replace these.
            mBeams.ModulusOfElasticity = 210000
            mBeams.ModulusOfRigidity = 81000
            mBeams.SpecificMass = 7850

            MapStrings()
            ' A status of 2 after MapStrings aborts loading: the form is disposed before any
            ' control or database work is done.
            If loadStatus = 2 Then
                Me.Dispose(True)
                Exit Sub
            End If


            SetStringsForControls()

            ' When editing, properties are read back from Solid Edge and the create button is
            ' relabelled as an update. Otherwise the last saved command data, if present, is split
            ' into the form's fields, and the first load and support are tagged.
            If EditFlag = True Then
                Get_SEProperties()
                btnCreate.Text = CaptionUpdate
                If loadStatus = 2 Then
                    Me.Dispose(True)
                    Exit Sub
                End If

            Else
                Dim bSet As Boolean = True
                Call (New SEERCommon.SEERIOProperties).Get_LastCommand(tempData, 11, bSet)
                If bSet = True Then
                    Call Separate_Data(tempData)
                    lTagForLoad = 1
                    lTagForSupport = 1
                End If
            End If

            ' The database connection is opened for the chosen standard. Without it the form
            ' cannot continue, so it reports the error and disposes itself.
            Dbconnection = dbObj.OpenConnection(StdChoosen)
            If IsNothing(Dbconnection) = True Then
                MsgBox(strErrorDatabase, MsgBoxStyle.Critical, Me.Text)
                Me.Dispose(True)
                Exit Sub
            End If

            ' The add and remove buttons mirror the limits used throughout this form: one to two
            ' supports and one to fifteen loads. A count between the limits, such as 5 loads,
            ' leaves these buttons unchanged here.
            If mBeams.SupportCount = 2 Then
                btnAddSupport.Enabled = False
                btnRemoveSupport.Enabled = True
            ElseIf mBeams.SupportCount = 1 Then
                btnAddSupport.Enabled = True
                btnRemoveSupport.Enabled = False
            End If

            If mBeams.LoadCount = 15 Then
                btnAddLoad.Enabled = False
                btnRemoveLoad.Enabled = True
            ElseIf mBeams.LoadCount = 1 Then
                btnAddLoad.Enabled = True
                btnRemoveLoad.Enabled = False
            End If

            'Initialise graphics values array
            Call InitialiseArrays()

            'Build SELBeamparameters flexgrid
            Call buildSELBeamParameters()

            'Build SELSupports flexgrid
            ActiveSupportNumber = 1
            ' The grids are built with the first support and load active. The same numbers are
            ' passed to every later StartBeamGraphics call, so they must be set before drawing.
            Call buildSELSupports(ActiveSupportNumber)

            'Build SELLoads flexgrid
            ActiveLoadNumber = 1
            Call buildSELLoads(ActiveLoadNumber)

            ' The graph area size is captured before the first calculation, which runs only after
            ' all three grids are filled.
            ControlHeight = pictureGraph.Height
            ControlWidth = pictureGraph.Width

            Call BeamCalculations()

            ' The Solid Edge check runs only while loadStatus is still 0. An assembly whose Path
            ' is empty has not been saved, so the form shows the error, closes the connection and
            ' disposes itself.
            If loadStatus = 0 Then
                myApp = GetObject(, "SolidEdge.Application")

                myDoc = myApp.ActiveDocument

                ' The active document type and document count are recorded before any part is
                ' created.
                MyStartDocType = myApp.ActiveDocumentType
                MyStartDocCount = myApp.Documents.Count

                If (myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso (myDoc.Path = "") Then
                    MsgBox(strErrorAssemblyNotSaved, MsgBoxStyle.Critical, ComponentTitle)
                    Dbconnection.Close()
                    Dbconnection.Dispose()
                    Me.Dispose(True)
                    myDoc = Nothing
                    myApp = Nothing
                    Exit Sub
                End If
            End If

            ' Reached only when no earlier step aborted or threw.
            loadStatus = 1

            AcceptButton = btnCalculate
            CancelButton = btnCancel

            TabControl1.SelectTab(0)
            btnCalculate.Select()

            'Dynamic positioning of controls.

            SELBeamParameters.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
            ' Width leaves a margin of the grid's Left offset on each side. At a scale factor of
            ' 1, a 300-pixel group with Left 6 gives 300 - 2*6 = 288.
            SELBeamParameters.Width = groupSections.Width - (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(2) * SELBeamParameters.Left)
            ' Height is a fixed fraction of the group box. At a scale factor of 1, 208*100/244 is
            ' about 85.25, and dividing by 100 gives 0.8525, so a 244-pixel group yields a
            ' 208-pixel grid. The supports and loads grids use 169/244, and the result grids use
            ' 256/296, in the same way.
            SELBeamParameters.Height = (groupSections.Height * (((SEERCommon.FileUtils.SEDPIHelperScalePixelsX(208) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(244))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)

            ' The supports and loads grids start 7 scaled pixels below the remove buttons.
            SELSupports.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(7) + btnRemoveSupport.Top + btnRemoveSupport.Height
            SELSupports.Width = groupSupports.Width - SEERCommon.FileUtils.SEDPIHelperScalePixelsX(2) * SELSupports.Left
            SELSupports.Height = (groupSupports.Height * (((SEERCommon.FileUtils.SEDPIHelperScalePixelsX(169) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(244))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)

            SELLoads.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(7) + btnRemoveLoad.Top + btnRemoveSupport.Height
            SELLoads.Width = groupLoads.Width - (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(2) * SELLoads.Left)
            SELLoads.Height = (groupLoads.Height * (((SEERCommon.FileUtils.SEDPIHelperScalePixelsX(169) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(244))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)

            SELResultXYPlane.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
            SELResultXYPlane.Width = groupXYPlaneResults.Width - (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(2) * SELResultXYPlane.Left)
            SELResultXYPlane.Height = (groupXYPlaneResults.Height * (((SEERCommon.FileUtils.SEDPIHelperScalePixelsX(256) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(296))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)

            SELResultXZPlane.Top = SEERCommon.FileUtils.SEDPIHelperScalePixelsX(15)
            SELResultXZPlane.Width = groupXZPlaneResults.Width - (SEERCommon.FileUtils.SEDPIHelperScalePixelsX(2) * SELResultXZPlane.Left)
            SELResultXZPlane.Height = (groupXZPlaneResults.Height * (((SEERCommon.FileUtils.SEDPIHelperScalePixelsX(256) * SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(296))) / SEERCommon.FileUtils.SEDPIHelperScalePixelsX(100)

            Call Globals.SetFlatStyleForAllButtons(Me)
            Call Globals.SetBackColorForAllTextBoxes(Me)

        Catch ex As Exception
            ' Any failure while loading is shown as a general error and sets loadStatus to -1. The
            ' Finally block releases the COM references either way.
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
            loadStatus = -1
        Finally
            myApp = Nothing
            myDoc = Nothing
        End Try

    End Sub


#Region "Help"

    ''' <summary>
    ''' F1 opens the help topic for the selected tab; tabs other than the two listed show nothing.
    ''' </summary>
    Private Sub frmBeams_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try
            Dim aTabName As String
            aTabName = TabControl1.SelectedTab.Name
            Select Case aTabName
                Case TabPage1.Name
                    ShowHtmlHelp("sesync.chm", "Beams_DesignTab.htm")
                Case TabPage2.Name
                    ShowHtmlHelp("sesync.chm", "Beams_CalcResults.htm")
            End Select
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try


    End Sub

#End Region

    ''' <summary>
    ''' Closes the connection only if it is still open, then asks dbObj to close its own. An error
    ''' from that step is ignored, so the remaining references are still released.
    ''' </summary>
    Private Sub frmBeams_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Try
            If IsNothing(Dbconnection) = False Then
                If Dbconnection.State = ConnectionState.Open Then
                    Dbconnection.Close()
                    Dbconnection.Dispose()
                End If
            End If
            Try
                dbObj.CloseConnection1()
                Dbconnection = Nothing
            Catch ex As Exception

            End Try

            dbObj = Nothing
            regObj = Nothing
            regionalObj = Nothing

            mBeams = Nothing
            Me.Dispose(True)
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub


#Region "Support Operations"

    Private Sub btnAddSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddSupport.Click
        Try
            ' A positive return from AddSupport means a support was added. Only then are the
            ' selection, order, labels, grid and drawing refreshed.
            If mBeams.AddSupport() > 0 Then
                ActiveSupportNumber = GetActiveSupportNumber(ActiveSupportNumber)
                ' Supports are re-sorted into ascending order after adding, so the grid and
                ' drawing list them in that order.
                mBeams.ArrangeSupportsAscendingOrder()

                ' ReDim creates SupportCount + 1 elements, labelled from "1": with two supports
                ' the labels are "1", "2" and "3".
                ReDim vSupportNumber(mBeams.SupportCount)
                Dim i As Integer
                For i = 0 To mBeams.SupportCount
                    vSupportNumber(i) = CStr(i + 1)
                Next i

                Call buildSELSupports(ActiveSupportNumber)
                modGraphics.StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using g As Graphics = pictureBeam.CreateGraphics()
                    g.DrawImage(bmpBeam, 0, 0)
                End Using
                pictureBeam.Refresh()

            End If

            ' Button state is set whether or not the add succeeded. At two supports adding is
            ' disabled, and with one support removing is disabled.
            If mBeams.SupportCount < 2 Then
                btnAddSupport.Enabled = True
                If mBeams.SupportCount = 1 Then
                    btnRemoveSupport.Enabled = False
                Else
                    btnRemoveSupport.Enabled = True
                End If
            Else
                btnAddSupport.Enabled = False
                btnRemoveSupport.Enabled = True
            End If

        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

    Private Sub btnRemoveSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveSupport.Click

        Try
            Dim i As Integer
            Dim deletedSupportNumber As Integer
            deletedSupportNumber = ActiveSupportNumber

            ' The support removed is the active one, and a positive return means it was removed.
            If mBeams.RemoveSupport(deletedSupportNumber) > 0 Then
                ActiveSupportNumber = GetActiveSupportNumber(ActiveSupportNumber)
                mBeams.ArrangeSupportsAscendingOrder()

                ReDim vSupportNumber(mBeams.SupportCount)
                For i = 0 To mBeams.SupportCount
                    vSupportNumber(i) = CStr(i + 1)
                Next i

                ' The selection moves to the support before the deleted one, clamped at 1.
                ' Deleting support 2 selects 1; deleting support 1 gives 0, which becomes 1.
                ActiveSupportNumber = deletedSupportNumber - 1
                If ActiveSupportNumber = 0 Then
                    ActiveSupportNumber = 1
                End If

                Call buildSELSupports(ActiveSupportNumber)
                modGraphics.StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using g As Graphics = pictureBeam.CreateGraphics()
                    g.DrawImage(bmpBeam, 0, 0)
                End Using
                pictureBeam.Refresh()
            End If

            ' Adding is re-enabled after every removal attempt. Removing stays enabled only while
            ' SupportCount is not 1.
            btnAddSupport.Enabled = True
            If mBeams.SupportCount = 1 Then
                btnRemoveSupport.Enabled = False
            Else
                btnRemoveSupport.Enabled = True
            End If

        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

#End Region

#Region "Load Operations"

    Private Sub btnAddLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLoad.Click

        Try
            ' Follows the same sequence as adding a support, with a limit of fifteen loads instead
            ' of two supports.
            If mBeams.AddLoad() > 0 Then
                ActiveLoadNumber = GetActiveLoadNumber(ActiveLoadNumber)
                mBeams.ArrangeLoadsAscendingOrder()

                ' vLoadNumber gets LoadCount + 1 labels starting at "1", so three loads give "1"
                ' through "4".
                ReDim vLoadNumber(mBeams.LoadCount)
                Dim i As Short
                For i = 0 To mBeams.LoadCount
                    vLoadNumber(i) = CStr(i + 1)
                Next i

                buildSELLoads(ActiveLoadNumber)
                modGraphics.StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using g As Graphics = pictureBeam.CreateGraphics()
                    g.DrawImage(bmpBeam, 0, 0)
                End Using
                pictureBeam.Refresh()

            End If

            ' At fifteen loads adding is disabled; below that, removing is disabled only when one
            ' load remains.
            If mBeams.LoadCount < 15 Then
                btnAddLoad.Enabled = True
                If mBeams.LoadCount = 1 Then
                    btnRemoveLoad.Enabled = False
                Else
                    btnRemoveLoad.Enabled = True
                End If
            Else
                btnAddLoad.Enabled = False
            End If

        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

    Private Sub btnRemoveLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveLoad.Click

        Try
            Dim i As Short
            Dim deletedLoadNumber As Short
            deletedLoadNumber = ActiveLoadNumber

            ' The load removed is the active one. On success the list is re-sorted and relabelled
            ' before the selection moves.
            If mBeams.RemoveLoad(deletedLoadNumber) > 0 Then
                mBeams.ArrangeLoadsAscendingOrder()

                ReDim vLoadNumber(mBeams.LoadCount)
                For i = 0 To mBeams.LoadCount
                    vLoadNumber(i) = CStr(i + 1)
                Next i

                ' As with supports, the previous load is selected, clamped at 1: removing load 3
                ' selects load 2, and removing load 1 selects load 1.
                ActiveLoadNumber = deletedLoadNumber - 1
                If ActiveLoadNumber = 0 Then
                    ActiveLoadNumber = 1
                End If

                buildSELLoads(ActiveLoadNumber)
                modGraphics.StartBeamGraphics(grBeam, pictureBeam.Width, pictureBeam.Height, ActiveLoadNumber, ActiveSupportNumber, False)
                DrawXYZAxisOnBeam()
                Using g As Graphics = pictureBeam.CreateGraphics()
                    g.DrawImage(bmpBeam, 0, 0)
                End Using
                pictureBeam.Refresh()
            End If

            btnAddLoad.Enabled = True
            If mBeams.LoadCount = 1 Then
                btnRemoveLoad.Enabled = False
            Else
                btnRemoveLoad.Enabled = True
            End If

        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

#End Region

    ''' <summary>
    ''' The wait cursor is restored in Finally, so it returns to normal even when the calculation
    ''' throws.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click

        Try
            Cursor = Cursors.WaitCursor
            Calculate(True)
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        Finally
            Cursor = Cursors.Default
        End Try

    End Sub

    ''' <summary>
    ''' Create the part
    ''' </summary>
    ''' <param name="sender"></param>
    ''' <param name="e"></param>
    ''' <remarks></remarks>

    Private Sub btnCreate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCreate.Click
        ' Hides the form, builds the part through CreatePart and, in an assembly, places it as a
        ' new occurrence. The form is then closed whatever happened.
        Dim myApp As SolidEdge.Framework.Interop.Application
        Dim myAsmDoc As SolidEdge.Assembly.Interop.AssemblyDocument
        Dim myAsmSyncDoc As SolidEdge.Assembly.Interop.AssemblyDocument

        ' Hide our UI so the user doesn't fiddle with anything.
        Hide()
        Dim myDoc As Object
        Try
            myApp = GetObject(, "SolidEdge.Application")
            If myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Then
                myDoc = myAsmDoc
            ElseIf myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                myDoc = myAsmSyncDoc
            End If

            ' Only ordinary and synchronous assembly documents receive the new part. For any other
            ' active document, CreatePart still runs, but its file name is not used.
            If (myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument) _
                 Or (myApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) Then

                myDoc = myApp.ActiveDocument

                ' Create the component.
                Dim sFilename As String
                sFilename = CreatePart()
                ' An empty file name means no part file was produced, so nothing is placed.
                ' DoEvents lets pending window messages be processed before the assembly is
                ' changed.
                If sFilename <> "" Then
                    System.Windows.Forms.Application.DoEvents()

                    ' In edit mode no occurrence is added. A new part is placed with its three
                    ' origin and three angle arguments all zero.
                    If Not EditFlag Then
                        myDoc.Occurrences.AddWithTransform(sFilename, 0, 0, 0, 0, 0, 0)
                    End If
                End If
            Else
                Call CreatePart()
            End If

        Catch ex As Exception
            ' The error box appears only when Solid Edge itself is showing alerts.
            If myApp IsNot Nothing AndAlso myApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        Finally
            myApp = Nothing
            myDoc = Nothing
        End Try

        ' Close runs even after a failure, and any exception from closing is discarded.
        Try
            Close()
        Catch ex As Exception
        End Try

    End Sub

    Private Sub btnMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMaterial.Click

        ' The material dialog is modal and is disposed in Finally, whether or not it raised an
        ' error.
        Dim frmMaterial As New frmMaterial
        Try
            Cursor = Cursors.WaitCursor
            frmMaterial.ShowDialog()
            Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        Finally
            frmMaterial.Dispose()
        End Try

    End Sub


    ''' <summary>
    ''' Uses the same tab-to-topic mapping as the F1 handler, so a new tab needs an entry in both.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click

        Try
            Dim aTabName As String
            aTabName = TabControl1.SelectedTab.Name
            Select Case aTabName
                Case TabPage1.Name
                    ShowHtmlHelp("sesync.chm", "Beams_DesignTab.htm")
                Case TabPage2.Name
                    ShowHtmlHelp("sesync.chm", "Beams_CalcResults.htm")
            End Select
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

#Region "Result Graphs"

    ''' <summary>
    ''' A press starts a slider drag only if it maps inside the beam span. For a 2.5 m section the
    ''' span is 2500 mm; a press mapped to 1200 mm sets MoveSlider and shows the slider there.
    ''' </summary>
    Private Sub pictureGraph_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureGraph.MouseDown
        Dim mtheApp As SolidEdge.Framework.Interop.Application
        Dim mtheDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            mtheApp = GetObject(, "SolidEdge.Application")
            mtheDoc = mtheApp.ActiveDocument
            Dim spanLength As Double
            spanLength = mBeams.Section1.SectionLength * 1000 'meters to mm
            XCoordinate = DisplayXCoordinate(e.X)
            If (XCoordinate >= 0) And (XCoordinate <= spanLength) Then
                MoveSlider = True
                ' XCoordinate is in millimetres, while FormatUnit takes Solid Edge's internal
                ' length unit of metres, hence the division by 1000. The text then appears in the
                ' document's own length units.
                txtXCoordinate.Text = mtheDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLength, XCoordinate / 1000)
                DrawGraphAndSlider(e.X)
            Else
                MoveSlider = False
            End If

        Catch ex As Exception
            If mtheApp IsNot Nothing AndAlso mtheApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            mtheApp = Nothing
            mtheDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Acts only during a drag begun in MouseDown. Positions outside the span are ignored, so the
    ''' slider stays at the last valid point instead of leaving the beam.
    ''' </summary>
    Private Sub pictureGraph_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureGraph.MouseMove
        Dim mtheApp As SolidEdge.Framework.Interop.Application
        Dim mtheDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            mtheApp = GetObject(, "SolidEdge.Application")
            mtheDoc = mtheApp.ActiveDocument
            If MoveSlider = True Then
                XCoordinate = DisplayXCoordinate(e.X)
                Dim spanLength As Double
                spanLength = mBeams.Section1.SectionLength * 1000 'in mm
                XCoordinate = DisplayXCoordinate(e.X)
                If (XCoordinate >= 0) And (XCoordinate <= spanLength) Then
                    ' The resize cursor is shown only while the pointer maps to a valid position.
                    pictureGraph.Cursor = Cursors.SizeWE
                    DrawGraphAndSlider(e.X)
                    txtXCoordinate.Text = mtheDoc.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitLength, XCoordinate / 1000)
                End If
            End If
        Catch ex As Exception
            If mtheApp IsNot Nothing AndAlso mtheApp.DisplayAlerts Then MsgBox(strErrorGeneral, MsgBoxStyle.Information, Me.Text)
        Finally
            mtheApp = Nothing
            mtheDoc = Nothing
        End Try
    End Sub

    ''' <summary>
    ''' Releasing the button ends the drag, so further moves are ignored until the next press inside
    ''' the span.
    ''' </summary>
    Private Sub pictureGraph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictureGraph.MouseUp
        Try
            MoveSlider = False
            pictureGraph.Cursor = Cursors.Default
        Catch ex As Exception
            MsgBox(strErrorGeneral, MsgBoxStyle.Information, ComponentTitle)
        End Try

    End Sub

#End Region


End Class
End Namespace
