' Event handlers for a shaft design form that edits a SEERShafts model (sections, supports,
' loads), draws it and shows calculation results. Load runs first: it creates the model, restores
' data from the document or the last command, opens the database and checks the Solid Edge
' document; any abort jumps to EndPath and disposes the form. The first Activated then builds the
' offscreen bitmaps and calls StartGraphics and PerformInitialization. Each edit handler changes
' mShaft, rebuilds the combo, arrays and lists that depend on it, re-applies the button limits and
' calls StartGraphics to redraw. Paint handlers only copy the bitmaps to the screen.
Option Strict Off
Option Explicit On

Imports SolidEdge.Framework.Interop
Imports SEERCommon
Imports SELISTCTRLXLib

Namespace Shaft
Partial Friend Class frmShaft
    Inherits System.Windows.Forms.Form
#Region " "

    ''' <summary>
    ''' Wraps the mShaft field that every handler here reads; Load assigns a fresh SEERShafts and
    ''' Closed sets it to Nothing.
    ''' </summary>
    Public Property Shaft() As SEERShafts
        Get
            Return mShaft
        End Get
        Set(ByVal Value As SEERShafts)
            mShaft = Value
        End Set
    End Property

    ''' <summary>
    ''' Receives the previous command's data from Get_LastCommand in Load (non-edit mode only); it
    ''' is then passed to seperate_Data.
    ''' </summary>
    Private tempData As Object

    ''' <summary>
    ''' Activated fires every time the form regains focus, so the one-time setup is guarded by a
    ''' Static flag; On Error Resume Next means a failing step is skipped and the next still runs.
    ''' </summary>
    Private Sub frmShaft_Activated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Activated
        On Error Resume Next

        ' Static in an instance method keeps its value per form instance across calls, so bitmaps
        ' and initialization happen once.
        Static flag As Boolean = False
        If flag = False Then
            FormActivatedForFirstTime = True
            ' Each bitmap is sized to the whole form, not to its picture box, and takes its
            ' resolution from that picture box's Graphics; drawing targets these bitmaps, and the
            ' Paint handlers copy them.
            objBitmap_ShaftDrawing = New Bitmap(Me.Width, Me.Height, picShaft.CreateGraphics)
            objGraphics_ShaftDrawing = System.Drawing.Graphics.FromImage(objBitmap_ShaftDrawing)
            objBitmap_GraphDrawing = New Bitmap(Me.Width, Me.Height, pictCalRes.CreateGraphics)
            objGraphics_GraphDrawing = System.Drawing.Graphics.FromImage(objBitmap_GraphDrawing)
            flag = True
            ' The active load and support indices must be set before StartGraphics, and the list
            ' builders and Let* handlers later use them to pick the row being edited.
            activeLoad = 1 '' selecting the default first load  
            activeSupport = 2 '' selecting the default first Support 
            ' FormActivatedForFirstTime is True only while StartGraphics and PerformInitialization
            ' run on this first pass, and is cleared right after.
            Call StartGraphics()
            PerformInitialization()

            Me.FormActivatedForFirstTime = False
        End If
        ' Runs on every activation, so loadStatus returns to 1 even after other code changes it.
        loadStatus = 1
        ' Lets queued window messages, such as pending paints, run before the handler returns.
        System.Windows.Forms.Application.DoEvents()
    End Sub

    ''' <summary>
    ''' F1 help picks the topic from the selected tab; any tab other than TabPage1 or TabPage2 shows
    ''' nothing.
    ''' </summary>
    Private Sub frmShaft_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try

            Select Case TabControl1.SelectedTab.Name
                Case TabPage1.Name
                    Call ShowHtmlHelp("SEER_Help.chm", "shafts_design.htm")
                Case TabPage2.Name
                    Call ShowHtmlHelp("SEER_Help.chm", "shafts_calculate.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' Any GoTo EndPath disposes the form, but an exception only shows a message and leaves the
    ''' form alive.
    ''' </summary>
    Private Sub frmShaft_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objApplication As SolidEdge.Framework.Interop.Application

        Dim objActiveDocument As SolidEdge.Framework.Interop.SolidEdgeDocument

        '' Initializing the loadStatus to 0 
        loadStatus = 0
        Try

            mShaft = New SEERShafts
            ' Material values reset at every load; Closed sets them back to zero.
            ModOfElas = 210000
            ModOfRigidity = 81000
            Rho = 7850

            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")

            Call MapStrings()

            ' loadStatus was set to 0 just above, so a value of 2 here can only come from
            ' MapStrings and means abort.
            If loadStatus = 2 Then GoTo EndPath

            ' Edit mode reads the existing feature's properties and relabels the create button;
            ' new mode instead restores the inputs of the last command, if any.
            If (EditFlag = True) Then
                Call Get_SEProperties()
                btnCreate.Text = CaptionUpdate
                If loadStatus = 2 Then GoTo EndPath
            Else
                Dim IOPropertyObj As New SEERIOProperties
                Dim ret As Boolean = True
                Call IOPropertyObj.Get_LastCommand(tempData, 0, ret)
                ' seperate_Data runs only when Get_LastCommand leaves ret True; the two tags are
                ' reset to the first row only in that case.
                If ret = True Then
                    Call seperate_Data(tempData)
                    lTagForLoad = 1
                    lTagForSupport = 1
                End If
            End If
            'to open the SQLCon
            DbConnection = dbObj.OpenConnection(StartUpStub.stdChoosen)
            ' Without a connection the form cannot continue, so it reports the error and is
            ' disposed.
            If IsNothing(DbConnection) = True Then
                MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                GoTo EndPath
            End If
            'to read Unite system 
            Call mShaft.UOM.GetActiveDocumentUOM()


            ' Limits used by every handler: at most 25 sections, and deleting needs more than one.
            ' With Count 0 btnDelete keeps its current state.
            If mShaft.Count = 25 Then
                Me.btnAddAfter.Enabled = False
                Me.btnAddBefore.Enabled = False
            Else
                Me.btnAddAfter.Enabled = True
                Me.btnAddBefore.Enabled = True
            End If
            If mShaft.Count > 1 Then
                Me.btnDelete.Enabled = True
            ElseIf mShaft.Count = 1 Then
                Me.btnDelete.Enabled = False
            End If

            ' At most 15 loads; remove needs more than one. At 15 or more btnRemoveLoad is left as
            ' it was.
            If mShaft.LoadCount < 15 Then
                Me.btnAddLoad.Enabled = True
                If mShaft.LoadCount = 1 Then
                    Me.btnRemoveLoad.Enabled = False
                Else
                    Me.btnRemoveLoad.Enabled = True
                End If
            Else
                Me.btnAddLoad.Enabled = False
            End If
            ' GetObject with an empty path attaches to a running Solid Edge instance; if none runs
            ' it throws and the Catch below handles it.
            objApplication = GetObject(, "SolidEdge.Application")
            objActiveDocument = objApplication.ActiveDocument
            ' Document type and count at startup are kept in fields for use elsewhere in the
            ' class.
            MyStartDocType = objApplication.ActiveDocumentType
            MyStartDocCount = objApplication.Documents.Count

            ' An assembly (ordinary or synchronous) with an empty Path has never been saved, and
            ' the form refuses to start on it.
            If (objApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or objApplication.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso objActiveDocument.Path = "" Then
                MsgBox(errStr1, MsgBoxStyle.Critical, ComponentTitle)
                GoTo EndPath
            End If

            ' Enter triggers Calculate and Esc triggers Cancel.
            Me.AcceptButton = btnCalculate
            Me.CancelButton = btnCancel
            btnCalculate.Select()
            ' Marks the load as finished; abort paths above leave it at 0 or 2.
            loadStatus = 1

            ' Width is the group width minus SEDPIHelperScalePixelsX(2) times the control's Left;
            ' at unit scale with Left 6 that is group width minus 12.
            Me.SELShaftParameters.Width = Me.groupShaftParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELShaftParameters.Left
            ' Height is group height times 150/276. The scaled 100s cancel: at unit scale
            ' 150*100/276 = 54.35, then /100 = 0.5435, and a linear scale factor k gives the same
            ' ratio because it cancels. The other lists use 233/276, 210/276 and 235/280.
            Me.SELShaftParameters.Height = Me.groupShaftParameters.Height * ((FileUtils.SEDPIHelperScalePixelsX(150) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(276)) / FileUtils.SEDPIHelperScalePixelsX(100)

            Me.SELSupports.Width = Me.groupSupportParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELSupports.Left
            Me.SELSupports.Height = Me.groupSupportParameters.Height * ((FileUtils.SEDPIHelperScalePixelsX(233) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(276)) / FileUtils.SEDPIHelperScalePixelsX(100)

            Me.SELLoads.Width = Me.groupLoadParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELLoads.Left
            Me.SELLoads.Height = Me.groupLoadParameters.Height * ((FileUtils.SEDPIHelperScalePixelsX(210) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(276)) / FileUtils.SEDPIHelperScalePixelsX(100)

            Me.SELResultsXYPlane.Width = Me.groupXYPlane.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELResultsXYPlane.Left
            Me.SELResultsXYPlane.Height = Me.groupXYPlane.Height * ((FileUtils.SEDPIHelperScalePixelsX(235) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(280)) / FileUtils.SEDPIHelperScalePixelsX(100)

            Me.SELResultsXZPlane.Width = Me.groupXZPlane.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELResultsXZPlane.Left
            Me.SELResultsXZPlane.Height = Me.groupXZPlane.Height * ((FileUtils.SEDPIHelperScalePixelsX(235) * FileUtils.SEDPIHelperScalePixelsX(100)) / FileUtils.SEDPIHelperScalePixelsX(280)) / FileUtils.SEDPIHelperScalePixelsX(100)

            ' The shaft and load lists sit 7 scaled pixels below their Add buttons; the other
            ' lists use fixed scaled offsets from the top of their groups.
            Me.SELShaftParameters.Top = Me.btnAddAfter.Height + Me.btnAddAfter.Top + FileUtils.SEDPIHelperScalePixelsX(7)
            Me.SELSupports.Top = FileUtils.SEDPIHelperScalePixelsX(25)
            Me.SELLoads.Top = FileUtils.SEDPIHelperScalePixelsX(7) + Me.btnAddLoad.Top + Me.btnAddLoad.Height
            Me.SELResultsXYPlane.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            Me.SELResultsXZPlane.Top = FileUtils.SEDPIHelperScalePixelsX(15)

            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)

            ' Exit Sub keeps the success path away from EndPath; the Finally block still runs.
            Exit Sub
        Catch ex As Exception
            ' The message is suppressed when Solid Edge has alerts turned off, but still shown if
            ' the attach to Solid Edge itself failed.
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
            Exit Sub
        Finally
            ' Runs on every exit from the Try, including the GoTo jumps to EndPath, so the COM
            ' references are always dropped.
            objActiveDocument = Nothing
            objApplication = Nothing
        End Try
EndPath:
        ' Reached only by the abort jumps above.
        Me.Dispose(True)
    End Sub

    ''' <summary>
    ''' Closes the connection if open, lets dbObj close its own, then resets the shared values Load
    ''' set up.
    ''' </summary>
    Private Sub frmShaft_Closed(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Closed
        Try

            If (IsNothing(DbConnection) = False) Then
                If (DbConnection.State = ConnectionState.Open) Then
                    DbConnection.Close()
                    DbConnection.Dispose()
                End If
            End If
            ' Inner Try so a failing CloseConnection1 does not skip the reset below; its error is
            ' ignored.
            Try
                dbObj.CloseConnection1()
                DbConnection = Nothing
            Catch ex As Exception

            End Try

            mShaft = Nothing
            dbObj = Nothing
            regionalObj = Nothing
            Material = String.Empty
            MaterialIndex = 0
            ModOfElas = 0
            ModOfRigidity = 0
            Rho = 0
            HelpTopicID = 0
            loadStatus = 0
            Me.Dispose(True)
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Opens the material dialog modally; this handler does not redraw.
    ''' </summary>
    Private Sub btnSetMaterial_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSetMaterial.Click
        Try
            Dim frmMaterialObj As New frmMaterial
            frmMaterialObj.ShowDialog()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' AddSection mode 0 inserts before the section typed in cboSection; Val of empty or
    ''' non-numeric text gives 0. A positive return means success.
    ''' </summary>
    Private Sub btnAddBefore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddBefore.Click
        Dim i As Short

        Try
            If mShaft.AddSection(Val(cboSection.Text), 0) > 0 Then
                cboSection.Items.Clear()
                ' Rebuilds the section list and element labels from 1 to Count: Count 3 becoming 4
                ' gives items "1".."4" and elementNumberArray indexes 0..3. The support and load
                ' lists are rebuilt so their element choices match.
                For i = 1 To mShaft.Count
                    cboSection.Items.Add(CStr(i))
                Next i

                cboSection.SelectedIndex = 0

                ReDim elementNumberArray(0 To (mShaft.Count - 1))
                For i = 1 To mShaft.Count
                    elementNumberArray(i - 1) = CStr(i)
                Next i

                buildSupports(activeSupport)
                buildLoads(activeLoad)
            End If

            ' Button states are refreshed whether or not AddSection succeeded.
            If mShaft.Count = 25 Then
                Me.btnAddAfter.Enabled = False
                Me.btnAddBefore.Enabled = False
            Else
                Me.btnAddAfter.Enabled = True
                Me.btnAddBefore.Enabled = True
            End If
            If mShaft.Count > 1 Then
                Me.btnDelete.Enabled = True
            ElseIf mShaft.Count = 1 Then
                Me.btnDelete.Enabled = False
            End If
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same as btnAddBefore_Click, except that mode 1 inserts after the selected section.
    ''' </summary>
    Private Sub btnAddAfter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddAfter.Click
        Dim i As Short
        Try
            If mShaft.AddSection(Val(cboSection.Text), 1) > 0 Then
                cboSection.Items.Clear()
                For i = 1 To mShaft.Count
                    cboSection.Items.Add(CStr(i))
                Next i

                cboSection.SelectedIndex = 0

                ReDim elementNumberArray(0 To (mShaft.Count - 1))
                For i = 1 To mShaft.Count
                    elementNumberArray(i - 1) = CStr(i)
                Next i

                buildSupports(activeSupport)
                buildLoads(activeLoad)
            End If
            If mShaft.Count = 25 Then

                Me.btnAddAfter.Enabled = False
                Me.btnAddBefore.Enabled = False
            Else
                Me.btnAddAfter.Enabled = True
                Me.btnAddBefore.Enabled = True
            End If
            If mShaft.Count > 1 Then
                Me.btnDelete.Enabled = True
            ElseIf mShaft.Count = 1 Then
                Me.btnDelete.Enabled = False
            End If
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the section typed in cboSection, then moves or clamps supports and loads so that
    ''' each lies within an existing section's length.
    ''' </summary>
    Private Sub btnDelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnDelete.Click
        Dim i As Short
        Dim elementToBeDeleted As Short

        Try
            ' Count before removal is the number of the former last element, which no longer
            ' exists once removal succeeds.
            elementToBeDeleted = mShaft.Count
            If mShaft.RemoveSection(Val(cboSection.Text)) > 0 Then
                cboSection.Items.Clear()
                For i = 1 To mShaft.Count
                    cboSection.Items.Add(CStr(i))
                Next i

                cboSection.SelectedIndex = 0

                ReDim elementNumberArray(0 To (mShaft.Count - 1))
                For i = 1 To mShaft.Count
                    elementNumberArray(i - 1) = CStr(i)
                Next i

                'adjust supports

                For i = 1 To mShaft.SupportCount
                    ' A support on the old last element moves to the new last one, at its end.
                    ' With 4 sections, deleting one sets Count to 3, and the support goes to
                    ' element 3 at distance mShaft(3).Length. Only this number is rewritten; other
                    ' element numbers keep their values.
                    If mShaft.Supports(i).ElementNumber = elementToBeDeleted Then
                        mShaft.Supports(i).ElementNumber = mShaft.Count
                        mShaft.Supports(i).SupportDistance = mShaft(elementToBeDeleted - 1).Length
                    Else
                        'reset value if necessary
                        If mShaft.Supports(i).SupportDistance > mShaft(mShaft.Supports(i).ElementNumber).Length Then
                            mShaft.Supports(i).SupportDistance = mShaft(mShaft.Supports(i).ElementNumber).Length
                        End If
                    End If
                Next

                'adjust loads
                For i = 1 To mShaft.LoadCount
                    ' Loads follow the same rule as supports: those on the old last element move
                    ' to the end of the new last element, and the others are clamped to their own
                    ' section's length.
                    If mShaft.Loads(i).ElementNumber = elementToBeDeleted Then
                        mShaft.Loads(i).ElementNumber = mShaft.Count
                        mShaft.Loads(i).loadDistance = mShaft(elementToBeDeleted - 1).Length
                    Else
                        If mShaft.Loads(i).loadDistance > mShaft(mShaft.Loads(i).ElementNumber).Length Then
                            mShaft.Loads(i).loadDistance = mShaft(mShaft.Loads(i).ElementNumber).Length
                        End If
                    End If
                Next


                buildSupports(activeSupport)
                buildLoads(activeLoad)
            End If
            If mShaft.Count = 25 Then
                Me.btnAddAfter.Enabled = False
                Me.btnAddBefore.Enabled = False
            Else
                Me.btnAddAfter.Enabled = True
                Me.btnAddBefore.Enabled = True
            End If
            If mShaft.Count > 1 Then
                Me.btnDelete.Enabled = True
            ElseIf mShaft.Count = 1 Then
                Me.btnDelete.Enabled = False
            End If
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' The new load becomes the active one as index LoadCount; sorting may reorder the loads, but
    ''' activeLoad stays at that index.
    ''' </summary>
    Private Sub btnAddLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnAddLoad.Click
        Dim i As Short
        Try
            If mShaft.AddLoad() > 0 Then
                activeLoad = mShaft.LoadCount
                mShaft.ArrangeLoadsAscendingOrder()

                ' Rebuilds the load labels "1".."LoadCount" after sorting.
                ReDim loadNumberArray(mShaft.LoadCount - 1)
                For i = 1 To mShaft.LoadCount
                    loadNumberArray(i - 1) = CStr(i)
                Next i

                buildLoads(activeLoad)
            End If
            If mShaft.LoadCount < 15 Then
                Me.btnAddLoad.Enabled = True
                If mShaft.LoadCount = 1 Then
                    Me.btnRemoveLoad.Enabled = False
                Else
                    Me.btnRemoveLoad.Enabled = True
                End If
            Else
                Me.btnAddLoad.Enabled = False
            End If
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Removes the active load and moves the selection to the one before it: removing load 3 makes
    ''' load 2 active, and removing load 1 gives 0, which is clamped to 1.
    ''' </summary>
    Private Sub btnRemoveLoad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRemoveLoad.Click
        Dim i As Short
        Dim oldLoadNo As Short

        Try
            oldLoadNo = activeLoad
            If mShaft.RemoveLoad(oldLoadNo) > 0 Then
                mShaft.ArrangeLoadsAscendingOrder()
                ReDim loadNumberArray(mShaft.LoadCount - 1)
                For i = 1 To mShaft.LoadCount
                    loadNumberArray(i - 1) = CStr(i)
                Next i

                activeLoad = oldLoadNo - 1
                If activeLoad = 0 Then activeLoad = 1

                buildLoads(activeLoad)
            End If

            ' Add is re-enabled unconditionally, whether or not the removal succeeded.
            Me.btnAddLoad.Enabled = True
            If mShaft.LoadCount = 1 Then
                Me.btnRemoveLoad.Enabled = False
            Else
                Me.btnRemoveLoad.Enabled = True
            End If
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub


    ''' <summary>
    ''' Calculation errors reach the user only as the generic message.
    ''' </summary>
    Private Sub btnCalculate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCalculate.Click
        Try
            Call Calculations(True)

        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Close raises Closed, which performs the connection and state cleanup.
    ''' </summary>
    Private Sub btnCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCancel.Click
        Try

            Call Me.Close()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
        End Try
    End Sub

    ''' <summary>
    ''' Same tab-to-topic mapping as the F1 handler.
    ''' </summary>
    Private Sub btnHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnHelp.Click
        Try
            Select Case TabControl1.SelectedTab.Name
                Case TabPage1.Name
                    Call ShowHtmlHelp("SEER_Help.chm", "shafts_design.htm")
                Case TabPage2.Name
                    Call ShowHtmlHelp("SEER_Help.chm", "shafts_calculate.htm")
            End Select
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' The edited cell (row handle, column handle) is written into the model, then the drawing is
    ''' refreshed.
    ''' </summary>
    Private Sub SELShaftParameters_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELShaftParameters.DataChanged
        Try
            Call LetShaftParameters(e.hItem, e.hColumn)
            Call Me.StartGraphics()
        Catch ex As Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub

    ''' <summary>
    ''' activeSupport tells LetSupportParameters which support the list currently shows.
    ''' </summary>
    Private Sub SELSupports_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELSupports.DataChanged
        Call LetSupportParameters(e.hItem, e.hColumn, activeSupport)
        Call Me.StartGraphics()
    End Sub

    ''' <summary>
    ''' The loads list is rebuilt from the model after each edit and before the redraw.
    ''' </summary>
    Private Sub SELLoads_DataChanged(ByVal sender As System.Object, ByVal e As AxSELISTCTRLXLib._DSEListCtrlXEvents_DataChangedEvent) Handles SELLoads.DataChanged
        Call LetLoadParameters(e.hItem, e.hColumn, activeLoad)
        Call buildLoads(activeLoad)
        Call Me.StartGraphics()
    End Sub

    Private Sub picShaft_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles picShaft.Paint
        ' All drawing goes into the offscreen bitmap. Paint only copies it, so covered areas are
        ' restored without redrawing. Mono may paint before the first Activated made the bitmap.
        If objBitmap_ShaftDrawing IsNot Nothing Then e.Graphics.DrawImage(objBitmap_ShaftDrawing, 0, 0)
    End Sub

    ''' <summary>
    ''' Counterpart of picShaft_Paint for the results graph bitmap.
    ''' </summary>
    Private Sub pictCalRes_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles pictCalRes.Paint
        If objBitmap_GraphDrawing IsNot Nothing Then e.Graphics.DrawImage(objBitmap_GraphDrawing, 0, 0)
    End Sub

    ''' <summary>
    ''' Maps a click on the results graph to a position along the shaft and places the slider there.
    ''' </summary>
    Private Sub pictCalRes_MouseDown(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles pictCalRes.MouseDown
        Dim objApplication As SolidEdge.Framework.Interop.Application
        Dim objActiveDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
        Dim shaftLength As Double
        Try
            objApplication = GetObject(, "SolidEdge.Application")
            objActiveDocument = objApplication.ActiveDocument


            ' calculateShaftLength is scaled by 1000 to match XCoordinate. FormatUnit receives
            ' XCoordinate/1000 as a distance in Solid Edge's internal units.
            shaftLength = calculateShaftLength() * 1000
            XCoordinate = GetActualXCoordinate(e.X)
            ' Math.Round uses banker's rounding: 123.6 becomes 124 and 122.5 becomes 122. For a
            ' length of 0.5 (500 after scaling), a click mapped to 123.6 shows FormatUnit(0.124).
            XCoordinate = System.Math.Round(XCoordinate)
            If (XCoordinate >= 0 And XCoordinate <= shaftLength) Then
                DragSlider = True
                txtXCoordinate.Text = objActiveDocument.UnitsOfMeasure.FormatUnit(SolidEdge.Framework.Interop.UnitTypeConstants.igUnitDistance, XCoordinate / 1000)
                Call DrawSlider(e.X)
                ' Copies the freshly drawn bitmap straight to the screen instead of waiting for a
                ' Paint; Using disposes the temporary Graphics.
                Using objGraphics_Click As System.Drawing.Graphics = Me.pictCalRes.CreateGraphics
                    objGraphics_Click.DrawImage(objBitmap_GraphDrawing, 0, 0)
                End Using
            Else
                ' Clicks outside [0, shaftLength] turn dragging off and leave the slider
                ' unchanged.
                DragSlider = False
            End If

        Catch ex As Exception
            If objApplication Is Nothing OrElse objApplication.DisplayAlerts = True Then
                MsgBox(errGeneric, MsgBoxStyle.Information, ComponentTitle)
            End If
        Finally
            objApplication = Nothing
            objActiveDocument = Nothing
        End Try

    End Sub

#End Region

#Region "Controls' declarations "
#End Region

End Class
End Namespace
