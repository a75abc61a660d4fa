' Runs the load, help and close handling of the rack gear dialog. Load builds the rack gear model,
' the regional settings object and the database object. It then fills the inputs from the stored
' Solid Edge properties when editing, or from the last command data otherwise. After that it opens
' the database, calculates, checks the active Solid Edge document, builds the list controls and
' sizes them for the screen scaling. The shared loadStatus value goes from 0 during loading to 1
' when loading is done, and a value of 2 after input loading aborts the form. Closing releases the
' connection and the shared objects.
Imports Microsoft.VisualBasic
Imports System
Imports System.IO
Imports SolidEdge.Framework.Interop

Imports SEERMODEL
Imports SEERMODEL_Rkgr

Imports SEERCommon
Imports SEERCommon.SADIN
Imports AxSELISTCTRLXLib
Imports SELISTCTRLXLib
Namespace RackGear
#Disable Warning BC42105 ' Function doesn't return a value on all code paths
#Disable Warning BC42105 ' Function doesn't return a value on all code paths


Partial Friend Class frmRackGear
    Inherits System.Windows.Forms.Form

    Public WithEvents groupBoxDesignPara As System.Windows.Forms.GroupBox
    Public WithEvents pictureDesignParameter As System.Windows.Forms.PictureBox

    ''' <summary>
    ''' Opens the help topic for the selected tab, using tab indexes 0 to 2. Any other index shows
    ''' no help, and any error shows the generic message instead of propagating.
    ''' </summary>
    Private Sub frmRackGear_HelpRequested(ByVal sender As Object, ByVal hlpevent As System.Windows.Forms.HelpEventArgs) Handles Me.HelpRequested
        Try

            Select Case Me.TabControl1.SelectedIndex
                Case 0
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_DesignParameters.htm")

                Case 1
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedResults.htm")
                Case 2
                    ShowHtmlHelp("SEER_Help.chm", "RackGear_CalculatedDimensions.htm")
            End Select
        Catch ex As System.Exception
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        End Try
    End Sub
    ''' <summary>
    ''' The order matters here: the inputs must be loaded before the database opens and the results
    ''' are calculated, and the lists can only be built from calculated values.
    ''' </summary>
    Private Sub frmRackGear_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim ActiveDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        Try
            ' Zero marks loading in progress; the checks below compare against it.
            loadStatus = 0
            RackGear = New SEERRackGear()
            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            MapStrings()

            ' Both moduli default to 206000 and both material IDs to 0, so stored edit data or
            ' last command data loaded next can overwrite them.
            modOfElasticityP = 206000
            modOfElasticityG = 206000
            mat1ID = 0
            mat2ID = 0

            ' When editing, the stored properties are read and the strings are mapped again, and
            ' the create button becomes the update button.
            If (EditFlag = True) Then
                Call Get_SEProperties()
                MapStrings()
                btnCreate.Text = CaptionUpdate
            Else
                ' Otherwise the last command data is read starting at position 5, and it is parsed
                ' only if the call leaves Check True.
                Dim istart As Integer = 5
                Dim Check As Boolean = True
                Dim MyObj As SEERIOProperties
                MyObj = New SEERIOProperties()
                MyObj.Get_LastCommand(tempData, istart, Check)
                If Check = True Then
                    Seperate_Data(tempData)
                End If
            End If
            ' A loadStatus of 2 after the input loading aborts the form before any database work.
            If loadStatus = 2 Then
                Me.Dispose(True)
                Exit Sub
            Else
                ' If no connection can be opened, the user is told and the form is disposed.
                Dbconnection = dbObj.OpenConnection(StdChoosen)
                If (IsNothing(Dbconnection)) Then
                    MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                    Me.Dispose(True)
                    Exit Sub
                End If
            End If
            Call Calculate_Results()
            ' Attaches to the running Solid Edge instance; if none is running the call fails and
            ' the catch below shows the generic message.
            objApp = GetObject(, "SolidEdge.Application")
            ActiveDoc = objApp.ActiveDocument
            ' The document checks run only while loadStatus is still 0.
            If loadStatus = 0 Then
                ' Stores the document type and document count at start, cast to Short.
                MyStartDocType = CShort(objApp.ActiveDocumentType)
                MyStartDocCount = CShort(objApp.Documents.Count)
                ' For an assembly with an empty Path (never saved), the dialog refuses to open and
                ' releases the connection. A new design in a saved assembly gets the Yes relation.
                ' Any other document type gets Locked, even when editing.
                If objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument Or objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument Then
                    If ActiveDoc.Path = "" Then
                        MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)
                        Dbconnection.Close()
                        Dbconnection.Dispose()
                        Me.Dispose()
                        ActiveDoc = Nothing
                        objApp = Nothing
                        Exit Sub
                    Else
                        If EditFlag = False Then
                            RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Yes
                        End If
                    End If
                Else
                    RackGear.Guide.AssemblyRelation = SEERRackGuide.RackAssemblyRelation.Locked
                End If
            End If

            Call LetAddRowValues()
            Call BuildSELGearingParameters()
            Call BuildSELCalculationParameters()
            Call buildSELBasicdimensions()
            ' Enter runs the calculation and Escape cancels.
            Me.AcceptButton = btnCalculate
            Me.CancelButton = btnCancel
            TabControl1.SelectTab(0)
            btnCalculate.Select()


            ' From here on the form counts as fully loaded.
            loadStatus = 1
            ' Width is the group width minus the scaled left margin on both sides, and height is a
            ' fixed fraction of the group height; the factors of 100 cancel. If the scale helper
            ' returns its input unchanged, a group 300 wide with the list at left 6 gives 300 -
            ' 2*6 = 288. A group 223 high gives 223*193/223 = 193.
            SELGearingParameters.Width = CInt(groupGearingParameters.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SELGearingParameters.Left))
            SELGearingParameters.Height = CInt(groupGearingParameters.Height * (FileUtils.SEDPIHelperScalePixelsX(193) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(223)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELCalculationParameters.Width = CInt(groupCalculationParameters.Width - (FileUtils.SEDPIHelperScalePixelsX(2) * SELCalculationParameters.Left))
            SELCalculationParameters.Height = CInt(groupCalculationParameters.Height * (FileUtils.SEDPIHelperScalePixelsX(193) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(223)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELGeneralResults.Width = CInt(groupGeneralResults.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELGeneralResults.Left)
            ' Same sizing with other fractions; for example, the 168/200 used below turns a group
            ' 200 high into a list 168 high.
            SELGeneralResults.Height = CInt(groupGeneralResults.Height * (FileUtils.SEDPIHelperScalePixelsX(186) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(223)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELCalculatedLoadParameters.Width = CInt(groupCalculatedLoadParameters.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELCalculatedLoadParameters.Left)
            SELCalculatedLoadParameters.Height = CInt(groupCalculatedLoadParameters.Height * (FileUtils.SEDPIHelperScalePixelsX(168) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(200)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELStrengthValidation.Width = CInt(groupStrengthValidation.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELStrengthValidation.Left)
            SELStrengthValidation.Height = CInt(groupStrengthValidation.Height * (FileUtils.SEDPIHelperScalePixelsX(150) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(235)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELForces.Width = CInt(GroupForces.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELForces.Left)
            SELForces.Height = CInt(GroupForces.Height * (FileUtils.SEDPIHelperScalePixelsX(168) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(200)) / FileUtils.SEDPIHelperScalePixelsX(100))


            SELBasicDimensions.Width = CInt(GroupBasicDimensions.Width - FileUtils.SEDPIHelperScalePixelsX(2) * SELBasicDimensions.Left)
            SELBasicDimensions.Height = CInt(GroupBasicDimensions.Height * (FileUtils.SEDPIHelperScalePixelsX(231) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(268)) / FileUtils.SEDPIHelperScalePixelsX(100))

            SELGearingParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELCalculationParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELGeneralResults.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELCalculatedLoadParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' This list sits 7 scaled pixels below its text box instead of at a fixed top.
            SELStrengthValidation.Top = FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthValidation.Top + txtStrengthValidation.Height
            SELForces.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELBasicDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' Change windows button style here as other forms use this form.
            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)
        Catch ex As System.Exception
            ' Any failure during loading only shows the generic message; the form is not disposed
            ' here.
            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
        Finally
            ' Releases the Solid Edge references on every path, including the early exits.
            ActiveDoc = Nothing
            objApp = Nothing

        End Try

    End Sub

    ''' <summary>
    ''' Closes and disposes the connection only if it is still open. The database object's own close
    ''' is then tried with any error ignored, and all shared objects are cleared before the form is
    ''' disposed.
    ''' </summary>
    Private Sub frmRackGear_FormClosed(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        If Not IsNothing(Dbconnection) Then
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
        Dbconnection = Nothing
        dbObj = Nothing
        regObj = Nothing
        regionalObj = Nothing
        RackGear = Nothing
        Me.Dispose(True)
    End Sub

End Class
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
#Enable Warning BC42105 ' Function doesn't return a value on all code paths
End Namespace
