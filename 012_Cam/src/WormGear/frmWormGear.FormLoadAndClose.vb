' Sets up and tears down the worm gear form. Loading creates the gear model, regional settings and
' database helper. It then fills the inputs either from the edited Solid Edge object or from the
' last command, opens the database for the chosen standard, builds the eight property lists, runs
' a first calculation and sizes the lists for the screen scale. Closing releases the connection
' and clears the shared helper objects. The shared loadStatus steers loading: 2 disposes the form
' early, 0 allows the start document check, and passing that check sets it to 1.
Imports SolidEdge.Framework.Interop
Imports SEERCommon
Imports System.Data.SQLite
Imports SEERModel


Namespace WormGear
Partial Friend Class frmWormGear
    Inherits System.Windows.Forms.Form

    Public WithEvents txtStrengthCheck As TextBox
    Public WithEvents lblStrengthCheck As System.Windows.Forms.Label
    Public WithEvents PictureBox2 As PictureBox

    ''' <summary>
    ''' The connection is closed and disposed only while it is still open. CloseConnection1 always
    ''' runs afterwards, and any exception from it is ignored so the references below are still
    ''' cleared.
    ''' </summary>
    Private Sub frmWormGear_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        'Dispose the database connection and drop the object
        If Not IsNothing(DbConnection) Then
            If DbConnection.State = ConnectionState.Open Then
                DbConnection.Close()
                DbConnection.Dispose()
            End If
        End If
        Try
            dbObj.CloseConnection1()
            DbConnection = Nothing
        Catch ex As Exception
        End Try
        dbObj = Nothing
        regObj = Nothing
        regionalObj = Nothing

        WormGear = Nothing
        Me.Dispose(True) 'Release all resources
    End Sub

    ''' <summary>
    ''' Picks the help topic from the selected tab, indexes 0 to 2. Any other tab shows no help, and
    ''' errors are swallowed.
    ''' </summary>
    Private Sub frmWormGear_HelpRequested(ByVal sender As Object, ByVal hlpevent As HelpEventArgs) Handles Me.HelpRequested
        Try
            'HTML HELP ==!==
            Select Case TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_DesignTab.htm")
                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "WormGear_CalcDim.htm")
            End Select

        Catch Ex As Exception
        End Try
    End Sub

    Private Sub frmWormGear_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim SEApp As SolidEdge.Framework.Interop.Application
        Dim SEdoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try
            ' Reset on every load, so a status left from an earlier form does not skip the start
            ' document check.
            loadStatus = 0
            Me.CancelButton = btnCancel
            Me.AcceptButton = btnCalculate
            WormGear = New SEERWormGear()
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            MapStrings()
            ' A status of 2 after the string mapping disposes the form before any database work.
            If loadStatus = 2 Then Me.Dispose(True) : Exit Sub


            ' When editing, the values come from the Solid Edge object and the create button shows
            ' the update caption. Otherwise the stored last command of category 4 is read, and
            ' Seperate_Data applies it only while ReadOnlyMode is still True after the call.
            If EditFlag Then
                Call Get_SEProperties()
                Me.btnCreate.Text = CaptionUpdate
                If loadStatus = 2 Then Me.Dispose(True) : Exit Sub
            Else

                Dim ReadOnlyMode As Boolean = True
                Dim m_Category As Integer = 4
                Dim m_IOProperty As New SEERIOProperties()
                m_IOProperty.Get_LastCommand(tempData, m_Category, ReadOnlyMode)
                If ReadOnlyMode Then
                    Seperate_Data(tempData)
                End If

            End If

            ' Opened after the inputs are read, for the standard in StdChoosen. A Nothing result
            ' shows the database error and disposes the form.
            DbConnection = dbObj.OpenConnection(StdChoosen)

            If IsNothing(DbConnection) Then
                MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                Me.Dispose(True)
                Exit Sub
            End If

            WormGear.UOM.GetActiveDocumentUOM()

            Call LetAddRowValues()

            ' Lists 1 to 3 are built first, then Calculate_Results runs, so lists 4 to 8 are built
            ' after the results exist.
            Call BuildSEList1()
            Call BuildSEList2()
            Call BuildSEList3(False)
            Call Calculate_Results()
            Call BuildSEList4()
            Call BuildSEList5()
            Call BuildSEList6()
            Call BuildSEList7()
            Call BuildSEList8()

            ' Attaches to the running Solid Edge instance. If none is running, this throws and the
            ' Catch below handles it.
            SEApp = GetObject(, "SolidEdge.Application")
            SEdoc = SEApp.activeDocument

            ' The starting document type and count are recorded once. An assembly whose Path is
            ' empty has not been saved, so it is refused: the connection is released and the form
            ' disposed.
            If loadStatus = 0 Then
                MyStartDocType = SEApp.ActiveDocumentType
                MyStartDocCount = SEApp.Documents.Count
                If (SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or SEApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument) AndAlso SEdoc.Path = "" Then
                    MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)
                    DbConnection.Close()
                    DbConnection.Dispose()
                    MyBase.Dispose()
                    SEdoc = Nothing

                    SEApp = Nothing

                    Exit Sub
                End If
                ' Moving to 1 keeps the check above from running again.
                loadStatus = 1
                System.Windows.Forms.Application.DoEvents()

            End If

            Me.AcceptButton = btnCalculate
            Me.CancelButton = btnCancel
            TabControl1.SelectTab(0)
            btnCalculate.[Select]()
            ' Each list fills its group's width less twice its left margin. For example, a group
            ' 400 wide with Left 10 gives 380 if the scaling leaves 2 unchanged. Height is the
            ' group height times a ratio. If scaling returns its argument unchanged, list 1 gets
            ' 101*100/125/100, about 0.81 of the group height.
            SEListCtrl1.Width = groupDesignParameters1.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl1.Left)
            SEListCtrl1.Height = groupDesignParameters1.Height * (FileUtils.SEDPIHelperScalePixelsX(101) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(125)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl2.Width = groupDesignParameters2.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl2.Left)
            SEListCtrl2.Height = groupDesignParameters2.Height * (FileUtils.SEDPIHelperScalePixelsX(80) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(105)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl4.Width = groupCalculatedResults1.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl4.Left)
            SEListCtrl4.Height = groupCalculatedResults1.Height * (FileUtils.SEDPIHelperScalePixelsX(170) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(200)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl5.Width = groupCalculatedResults2.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl5.Left)
            SEListCtrl5.Height = groupCalculatedResults2.Height * (FileUtils.SEDPIHelperScalePixelsX(150) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(180)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl7.Width = groupCalculatedResults3.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl7.Left)
            SEListCtrl7.Height = groupCalculatedResults3.Height * (FileUtils.SEDPIHelperScalePixelsX(149) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(200)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl6.Width = groupCalculatedResults4.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl6.Left)
            SEListCtrl6.Height = groupCalculatedResults4.Height * (FileUtils.SEDPIHelperScalePixelsX(150) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(180)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl8.Width = groupCalculatedDimensions.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SEListCtrl8.Left)
            SEListCtrl8.Height = groupCalculatedDimensions.Height * (FileUtils.SEDPIHelperScalePixelsX(234) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(271)) / FileUtils.SEDPIHelperScalePixelsX(100)
            SEListCtrl1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SEListCtrl2.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SEListCtrl4.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SEListCtrl5.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' List 7 sits a scaled 7 pixels below the strength check text box instead of at the
            ' fixed top used by the others.
            SEListCtrl7.Top = FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height
            SEListCtrl6.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SEListCtrl8.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SetFlatStyleForAllButtons(Me)
            SetBackColorForAllTextBoxes(Me)
        Catch ex As Exception
            ' The generic error is shown when Solid Edge was never reached, or when it has alerts
            ' turned on.
            If IsNothing(SEApp) OrElse SEApp.DisplayAlerts Then
                MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            End If
        Finally
            'Release static SE objects
            SEdoc = Nothing
            SEApp = Nothing
        End Try
    End Sub

End Class
End Namespace
