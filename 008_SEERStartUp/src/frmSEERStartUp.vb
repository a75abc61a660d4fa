Imports System.Runtime.InteropServices
Friend Class frmSEERStartUp
	Inherits System.Windows.Forms.Form

    Private pDocument As SolidEdge.Framework.Interop.SolidEdgeDocument
	Private pEdgeBarPageHandle As Integer
	Private StartFlag As Boolean = False
    Private WindowTextColorARGB As Integer
    Private WindowColorARGB As Integer
	' The WM_SOLIDEDGECOLORTHMECHANGED message is sent when the color theme is changed
	Const WM_SYSCOLORCHANGE As Integer = &H15
    <DllImport("user32.dll", CharSet:=CharSet.Auto)>
    Private Shared Function RegisterWindowMessage(ByVal lpString As String) As Integer
    End Function
    ''' <summary>
    ''' RegisterWindowMessage returns the same message number for the same string to every caller in
    ''' the session, so this value is only known at run time and cannot be a Const.
    ''' </summary>
    Shared ReadOnly WM_SOLIDEDGECOLORTHMECHANGED As Integer = RegisteredMessage("JColorThemeChanged")

    ''' <summary>
    ''' Where user32 is not to be had (Mono outside Windows) the number is one of the range of
    ''' registered messages (&amp;HC000 to &amp;HFFFF) taken from the string, the same for the same string.
    ''' </summary>
    Private Shared Function RegisteredMessage(ByVal lpString As String) As Integer
        Try
            Return RegisterWindowMessage(lpString)
        Catch ex As Exception When TypeOf ex Is DllNotFoundException OrElse TypeOf ex Is EntryPointNotFoundException
            Return &HC000 Or (lpString.GetHashCode() And &H3FFF)
        End Try
    End Function

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As System.Windows.Forms.DragEventArgs) Handles ListView1.DragEnter

	End Sub

	Private Sub frmSEERStartUp_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        ' On Error Resume Next

        Init()
        ' Baseline colors are captured once at load so that WM_SYSCOLORCHANGE can tell a real
        ' color change from a repeated notification.
        WindowColorARGB = System.Drawing.SystemColors.Window.ToArgb
        WindowTextColorARGB = System.Drawing.SystemColors.WindowText.ToArgb
    End Sub
	Private Sub frmSEERStartUp_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim origin As SolidEdge.Framework.Interop.AddIn
        Dim Doc As Object
        ' On Error Resume Next
        Initialize(origin, Doc)

	End Sub

    Private Sub frmSEERStartUp_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        lblInput.Left = 12
        ' The combo box is placed 10 pixels right of the label's current width, and lblInput is
        ' AutoSize, so its position follows the label text.
        cboStandard.Left = lblInput.Left + lblInput.Width + 10
        lblInput.Text = strStandard
        With ListView1
            .Left = 0
            .Width = Me.Width - 6
            .Height = Me.Height - 40
        End With

        ' Init refills the list and resets cboStandard to its second entry, so the chosen standard
        ' is put back afterwards.
        Dim selIndex As Integer = cboStandard.SelectedIndex
        Init()
        If selIndex >= 0 Then cboStandard.SelectedIndex = selIndex
        RedrawForm(Me.Handle.ToInt32)
    End Sub

    ''' <summary>
    ''' The previously held document is released before the new one is stored; FormClosed passes
    ''' Nothing here, which releases the document and clears pDocument.
    ''' </summary>
    Public Sub Initialize(ByRef Addin As SolidEdge.Framework.Interop.AddIn, ByRef theDocument As Object)

        'Initialize method is required for Addin
        ' On Error Resume Next

        If pDocument IsNot Nothing AndAlso Runtime.InteropServices.Marshal.IsComObject(pDocument) Then
            Runtime.InteropServices.Marshal.ReleaseComObject(pDocument)
        End If

        pDocument = theDocument

    End Sub


	Public Property EdgeBarPageHandle() As Integer
		Get
            ' On Error Resume Next
            EdgeBarPageHandle = pEdgeBarPageHandle
		End Get
		Set(ByVal Value As Integer)
            ' On Error Resume Next

            pEdgeBarPageHandle = Value
		End Set
	End Property

	Public Property Document() As Object
		Get
            ' On Error Resume Next
            Document = pDocument
		End Get
		Set(ByVal Value As Object)

            pDocument = Value
		End Set
	End Property

	Protected Overrides Sub WndProc(ByRef m As System.Windows.Forms.Message)

        ' This is checked before MyBase.WndProc so the new theme colors are applied before default
        ' processing of the message.
        If m.Msg = WM_SOLIDEDGECOLORTHMECHANGED Then
            ' Handle the window message for changing the color theme
            ' change the color of the ListView1 to match the color theme
            ListView1.ForeColor = System.Drawing.SystemColors.WindowText
            ' change the color of the ImageList1 to match the color theme
            ImageList1.TransparentColor = System.Drawing.SystemColors.Window
            ' change the color of the combobox1 to match the color theme
            cboStandard.BackColor = System.Drawing.SystemColors.Window
            cboStandard.ForeColor = System.Drawing.SystemColors.WindowText
            ' there is a problem with the combodown with the highlighted color when the dropdown is closed, 
            ' the color of the text in the combobox and the color of the background of the combobox
            'to fix this problem, we need to duplicate the combobox and both the color of the text and combobox's background are the same as the WindowText and Window colors.
            ' it seems that when you change the color theme the  combobox is no longer handled
            'simple refresh seems to fix this problem
            cboStandard.Refresh()
            Me.Update()

        End If
        MyBase.WndProc(m)
        If m.Msg = WM_SYSCOLORCHANGE Then
            'if color scheme is changed build the form from scratch
            'getting the color system info ARGB codes and compare to previous value
            Dim icolorARGB As Integer = (System.Drawing.SystemColors.Window.ToArgb)
            Dim icolorTXTARGB As Integer = (System.Drawing.SystemColors.WindowText.ToArgb)
            ' The form is rebuilt only when the Window or WindowText color actually changed; after
            ' the rebuild the stored values are updated, so repeated messages with the same colors
            ' do nothing.
            If Not WindowColorARGB = icolorARGB Or Not WindowTextColorARGB = icolorTXTARGB Then
                BackColor = System.Drawing.SystemColors.Control
                Me.ForeColor = System.Drawing.SystemColors.ControlText
                ListView1.BackColor = System.Drawing.SystemColors.Window
                ListView1.ForeColor = System.Drawing.SystemColors.WindowText
                ' changes colors for both the combobox background and text colors whenever the user changes the colors
                cboStandard.BackColor = System.Drawing.SystemColors.Window
                cboStandard.ForeColor = System.Drawing.SystemColors.WindowText

                Me.Refresh()


                ' a simple refresh doesn't fix the problem with the combobox highlight when the dropdown is closed
                ' so we need to duplicate the combobox if the colors are changed
                DuplicateComboBox(cboStandard)
                'set new global color info to prevent more messages
                WindowColorARGB = System.Drawing.SystemColors.Window.ToArgb
                WindowTextColorARGB = System.Drawing.SystemColors.WindowText.ToArgb
            End If
        End If


    End Sub

    ' Duplicate the combobox when the colors are changed
    Private Sub DuplicateComboBox(originalComboBox As ComboBox)
        ' The copy takes location, size, style, font, items and selection only; it is created with
        ' the current theme colors.
        Dim duplicatedComboBox As New ComboBox()
        duplicatedComboBox.Location = originalComboBox.Location
        duplicatedComboBox.Size = originalComboBox.Size
        duplicatedComboBox.DropDownStyle = originalComboBox.DropDownStyle
        duplicatedComboBox.Font = originalComboBox.Font
        duplicatedComboBox.BackColor = System.Drawing.SystemColors.Window
        duplicatedComboBox.ForeColor = System.Drawing.SystemColors.WindowText

        ' Copy items from the original combobox to the duplicated one
        For Each item In originalComboBox.Items
            ' Items must be copied before SelectedIndex is set, because an index beyond the item
            ' count throws; an index of -1 is allowed.
            duplicatedComboBox.Items.Add(item)
        Next

        ' Set the selected index to match the original combobox
        duplicatedComboBox.SelectedIndex = originalComboBox.SelectedIndex

        ' Add the duplicate combobox to the parent container of the original combobox
        Me.Controls.Add(duplicatedComboBox)

        ' Remove the original combobox
        Me.Controls.Remove(originalComboBox)

        ' Update cboStandard reference
        cboStandard = duplicatedComboBox
        originalComboBox.Dispose()
    End Sub


    ''' <summary>
    ''' pDocument is dereferenced without a check, so it must be set before any message reaches this
    ''' handler.
    ''' </summary>
    Private Sub pAddin_WinProc(ByVal hwnd As Integer, ByVal nMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer)

        'Handles Edit Complete and Close of the document through File->Close

        ' On Error Resume Next

        If hwnd = pDocument.Application.hWnd Then
            Select Case nMsg
                Case 6
                    'this method gets called for Edit Complete and Edit Abandon
                    Me.Refresh()
                Case 32
                    ' The refresh happens only when wParam is the window two parent levels above
                    ' the edge bar page.
                    If wParam = GetParent(GetParent(pEdgeBarPageHandle)) Then
                        Me.Refresh()
                    End If
                Case Else
            End Select
        End If
        ' The below code is to notify the client when the document is closed through File->Close
        If wParam = FindWindowEx(GetParent(pEdgeBarPageHandle), 0, "SysTabControl32", Nothing) Then
            If lParam = 33685505 Then
                ' The resize handler is called directly so the layout and the list are rebuilt
                ' just as on a real resize.
                frmSEERStartUp_Resize(Me, New System.EventArgs)
                RedrawForm(Me.Handle.ToInt32)
                Me.Refresh()
            End If
        End If
    End Sub

    ''' <summary>
    ''' stdChoosen is one-based. Index 0 gives 1, and a cleared selection (-1) gives 0, which
    ''' callComponentDLL rejects. Fill_listView clears the items, so stdChoosen is briefly 0 until
    ''' Init selects index 1, which gives 2.
    ''' </summary>
    Private Sub cboStandard_SelectedIndexChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cboStandard.SelectedIndexChanged

        ' On Error Resume Next

        stdChoosen = cboStandard.SelectedIndex + 1
    End Sub

    Private Sub ListView1_DoubleClick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles ListView1.DoubleClick
        Try
            callComponentDLL()
            RedrawForm(Me.Handle.ToInt32)

        Catch ex As Exception
            MsgBox(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' RedrawForm runs on every key release, not only on Enter.
    ''' </summary>
    Private Sub ListView1_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles ListView1.KeyUp
        ' On Error Resume Next 

        If e.KeyCode = System.Windows.Forms.Keys.Enter Then
            callComponentDLL()
        End If
        RedrawForm(Me.Handle.ToInt32)
    End Sub

    Private Sub Init()

        Dim locFont As System.Drawing.Font
        locFont = New System.Drawing.Font(Font_Name, Font_Size, FontStyle.Regular)

        ' Set only when it differs: each new font makes the form scale its controls again (on Mono
        ' also for an equal font, and Init runs on every resize).
        If Not locFont.Equals(Me.Font) Then Me.Font = locFont
        Me.ListView1.Font = locFont
        Me.lblInput.Font = locFont
        ListView1.View = View.LargeIcon

        Fill_listView()
        ' Selecting index 1 raises SelectedIndexChanged, so stdChoosen becomes 2 by default.
        cboStandard.SelectedIndex = 1

    End Sub

    ''' <summary>
    ''' List position i shows image i and the component whose ImageIndex is i, so the order follows
    ''' ImageIndex rather than array order. For example, position 5 is CompArr(24), the rack gear.
    ''' </summary>
    Private Sub Fill_listView()
        Dim I As Short
        ' On Error Resume Next


        lblInput.Text = strStandard

        cboStandard.Items.Clear()
        cboStandard.Items.Add(strStandard1)
        cboStandard.Items.Add(strStandard2)
        cboStandard.Items.Add(strStandard3)
        cboStandard.Items.Add(strStandard4)

        ListView1.Items.Clear()
        ' The image list is attached before the items are added because the view is LargeIcon.
        ListView1.LargeImageList = ImageList1

        I = GetComponentAt(0)

        ListView1.Items.Add(CompArr(I).compName, 0)

        I = GetComponentAt(1)
        ListView1.Items.Add(CompArr(I).compName, 1)

        I = GetComponentAt(2)
        ListView1.Items.Add(CompArr(I).compName, 2)

        I = GetComponentAt(3)
        ListView1.Items.Add(CompArr(I).compName, 3)


        I = GetComponentAt(4)
        ListView1.Items.Add(CompArr(I).compName, 4)


        I = GetComponentAt(5)
        ListView1.Items.Add(CompArr(I).compName, 5)


        I = GetComponentAt(6)
        ListView1.Items.Add(CompArr(I).compName, 6)


        I = GetComponentAt(7)


        ListView1.Items.Add(CompArr(I).compName, 7)

        I = GetComponentAt(8)
        ListView1.Items.Add(CompArr(I).compName, 8)



        I = GetComponentAt(9)
        ListView1.Items.Add(CompArr(I).compName, 9)



        I = GetComponentAt(10)
        ListView1.Items.Add(CompArr(I).compName, 10)



        I = GetComponentAt(11)
        ListView1.Items.Add(CompArr(I).compName, 11)


        I = GetComponentAt(12)
        ListView1.Items.Add(CompArr(I).compName, 12)



    End Sub
    ''' <summary>
    ''' This searches slots 0 through UBound - 1, which is 0 to 24, so slot 25 is never examined.
    ''' When nothing matches it returns 0. Unused slots also have ImageIndex 0, but slot 0 comes
    ''' first, so index 0 still finds slot 0.
    ''' </summary>
    Private Function GetComponentAt(ByVal Ind As Short) As Short


        ' On Error Resume Next 
        Dim componentIndex As Short

        For componentIndex = 0 To UBound(CompArr) - 1
            If CompArr(componentIndex).ImageIndex = Ind Then
                GetComponentAt = componentIndex
                Exit Function
            End If
        Next


        'If we are here, we could not find the index

        'Last ditch effort
        GetComponentAt = 0

    End Function

    Private Sub callComponentDLL()
        'This function will handle calling the component DLL based on what is selected in the list box (selected component)
        Dim app As SolidEdge.Framework.Interop.Application = Nothing
        Dim originalSyncOrOrderedEnvironmentState As Object = Nothing
        Dim value As Object = 2
        Dim bIsReadOnly As Object = Nothing
        Dim bIsReadOnly_IndirectFiles As Object = Nothing
        Dim bIsReadOnly_IndirectFilesyBool As Boolean = False
        Dim wasStarted As Boolean = StartFlag

        Try
            Dim comp As Short
            ' FocusedItem is Nothing when no item has focus; the exception is caught and shown
            ' below, and no tool is opened.
            comp = GetComponentAt(CShort(ListView1.FocusedItem.Index))

            ' Only standards 1 to 4 are accepted, one for each entry in cboStandard.
            If stdChoosen < 1 Or stdChoosen > 4 Then Exit Sub

            'Call method to set approriate global parameters and get the pre-existing settings
            'We set the start environment as ordered during automation of the parts and assemblies
            If Not pDocument Is Nothing Then
                app = pDocument.Application

                If Not app Is Nothing Then
                    ' The original start environment is read before it is overwritten so that
                    ' Finally can put it back.
                    app.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, originalSyncOrOrderedEnvironmentState)

                    'Set the start environment for ordered modeling
                    app.SetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, value)

                    'Get whether current application is in Read Only Environment
                    app.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile, bIsReadOnly)
                    Dim bIsReadOnlyBool As Boolean = Convert.ToBoolean(bIsReadOnly)

                    'Get whether current application is in Read Only Environment for indirect files
                    app.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile_IndirectFiles, bIsReadOnly_IndirectFiles)
                    bIsReadOnly_IndirectFilesyBool = Convert.ToBoolean(bIsReadOnly_IndirectFiles)

                    ' Either read-only flag blocks the tool. Exit Sub inside Try still runs
                    ' Finally, so the start environment is restored.
                    If bIsReadOnlyBool Or bIsReadOnly_IndirectFilesyBool Then
                        MsgBox(ReadOnlyErrString, MsgBoxStyle.Critical, Edit_ER)
                        Exit Sub
                    End If

                End If

            End If

            ' stdChoosen is recomputed from the combo box so the tool gets the current selection.
            stdChoosen = cboStandard.SelectedIndex + 1
            SEERCommon.SEERIOProperties.Standard = stdChoosen

            ' Every tool class is created on each call, whichever one is selected.
            Dim Shaft As Shaft.clsShaft
            Shaft = New Shaft.clsShaft  'NEW, SHAFT
            Dim Cams As Cam.clsCams
            Cams = New Cam.clsCams  'NEW, Cams

            Dim compSpring As CompressionSpring.clsCompressionSpring32
            compSpring = New CompressionSpring.clsCompressionSpring32  'NEW, compSpring

            Dim extSpring As ExtensionSpring.ClsExtensionSpring
            extSpring = New ExtensionSpring.ClsExtensionSpring  'NEW, extSpring

            Dim spurGear As SpurGear.clsSpurGear
            spurGear = New SpurGear.clsSpurGear ' NEW SpurGear

            Dim bevelGear As BevelGear.clsBevelGear
            bevelGear = New BevelGear.clsBevelGear ' NEW BevelGear

            Dim syncBelt As SyncBelt.clsSyncBelt
            syncBelt = New SyncBelt.clsSyncBelt ' NEW SyncBelt

            Dim VBelt As VBelt.clsVBelt
            VBelt = New VBelt.clsVBelt ' NEW VBelt

            Dim chain As Chain.clsChains
            chain = New Chain.clsChains ' NEW chain

            Dim Beam As Beam.clsBeams
            Beam = New Beam.clsBeams '.. NEW, Beams

            Dim Column As Column.clsColumns
            Column = New Column.clsColumns '.. NEW, Columns

            Dim wormGear As WormGear.clsWormGear
            wormGear = New WormGear.clsWormGear ' NEW Worm Gear

            Dim rackGear As RackGear.clsRackGear
            rackGear = New RackGear.clsRackGear ' NEW Rack Gear

            ' Dispatch is on compID, not list position. StartFlag stays True while a tool's Start
            ' call runs, so a nested request during that call does nothing.
            Select Case CompArr(comp).compID
                Case 1001 '.. Shaft
                    If StartFlag = False Then
                        StartFlag = True
                        Shaft.StartShaft(stdChoosen)
                        StartFlag = False
                    End If
                Case 1002 '.. Cams
                    If StartFlag = False Then
                        StartFlag = True
                        Cams.StartCams(stdChoosen)
                        StartFlag = False
                    End If
                Case 1007 ' Spur Gear

                    If StartFlag = False Then
                        StartFlag = True
                        spurGear.StartSpurGear(stdChoosen)
                        StartFlag = False
                    End If

                Case 1008 ' Bevel Gear

                    If StartFlag = False Then
                        StartFlag = True
                        bevelGear.StartBevelGear(stdChoosen)
                        StartFlag = False
                    End If

                Case 1009 '.. Worm Gear

                    If StartFlag = False Then
                        StartFlag = True
                        wormGear.StartWormGear(stdChoosen)
                        StartFlag = False
                    End If

                Case 1013 '.. Chains

                    If StartFlag = False Then
                        StartFlag = True
                        chain.StartChains(stdChoosen)
                        StartFlag = False
                    End If
                Case 1003 '.. Compression Spring

                    If StartFlag = False Then
                        StartFlag = True
                        compSpring.StartCompressionSpring(stdChoosen)
                        StartFlag = False
                    End If
                Case 1004 '.. Extension Spring

                    If StartFlag = False Then
                        StartFlag = True
                        extSpring.StartExtensionSpring(stdChoosen)
                        StartFlag = False
                    End If


                Case 1011 ' Pulleys (VBelt)
                    If StartFlag = False Then
                        StartFlag = True
                        VBelt.StartVBelt(stdChoosen)
                        StartFlag = False
                    End If
                Case 1012 '.. Synchronized Belt
                    If StartFlag = False Then
                        StartFlag = True
                        syncBelt.StartSyncBelt(stdChoosen)
                        StartFlag = False
                    End If
                Case 1014 '.. Beams
                    If StartFlag = False Then
                        StartFlag = True
                        Beam.StartBeams(stdChoosen)
                        StartFlag = False
                    End If

                Case 1018 '.. Columns
                    If StartFlag = False Then
                        StartFlag = True
                        Column.StartColumns(stdChoosen)
                        StartFlag = False
                    End If

                Case 1025 ' Rack Gear

                    If StartFlag = False Then
                        StartFlag = True
                        rackGear.StartRackGear(stdChoosen)
                        StartFlag = False
                    End If

            End Select

        Catch ex As Exception
            MsgBox(ex.Message)
        Finally
            If Not wasStarted Then StartFlag = False
            'set back to original value
            If app IsNot Nothing Then
                ' The original value is restored even after an exception. When app is Nothing, no
                ' setting was changed.
                app.SetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, originalSyncOrOrderedEnvironmentState)
            End If
        End Try
    End Sub

    Private Sub lblInput_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblInput.Click

    End Sub
End Class
