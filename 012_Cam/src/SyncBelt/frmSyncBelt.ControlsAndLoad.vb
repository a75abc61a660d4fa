' Loads the synchronous belt form by building a fresh belt model, then either reading the edited
' feature's properties or restoring the last command's data. It then opens the database for the
' chosen standard, fills the choice lists, and checks the active Solid Edge document to set how
' the belt relates to an assembly. Next it builds the grids, runs a first calculation, and fits
' each grid into its group box with DPI-scaled sizes. loadStatus tracks progress: it is 0 while
' loading and 1 once loading is done, and 2 left by the earlier reads ends the load.
Imports SEERCommon
Imports SEERModel

Namespace SyncBelt
Partial Friend Class frmSyncBelt
    Inherits System.Windows.Forms.Form

    Private WithEvents btnOpion As Button
    Private WithEvents groupDesignParameters As GroupBox
    Private WithEvents groupCalculationParameters As GroupBox
    Private WithEvents pictureDesignParameters As PictureBox

#Region " Windows Form Designer generated code "

#End Region
#Region "Variables"
#End Region

    Private Sub frmSyncBelt_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Dim objApp As SolidEdge.Framework.Interop.Application
        Dim objDoc As SolidEdge.Framework.Interop.SolidEdgeDocument

        Try

            ' Reset so that the abort check below and the Catch block both treat the form as still
            ' loading.
            loadStatus = 0

            ' A new model on every load; the fill calls below read SyncBelt.Section from it.
            SyncBelt = New SEERSyncBelt

            regionalObj = New SEERReginalSetttingsClass("DTSEERV19")
            dbObj = New SEERDataBaseClass("DTSEERV19")
            'SET STRING VARIABLES
            MapStrings()

            If EditFlag Then

                Get_SEProperties()
                ' Records which pulley is being edited, taken from the current pulley after the
                ' properties are read.
                EditPulleyNumber = CurrentPulleyNumber
                btnCreate.Text = CaptionUpdate
            Else
                Dim status As Boolean = True
                ''Fill command manager to check when one process stop and the other continue.
                Call New SEERIOProperties().Get_LastCommand(tempdata, 9, status)
                If status = True Then
                    Call Me.Seperate_Data(tempdata)
                End If

            End If

            ' A value of 2 left by the reads above stops the load before any database or Solid
            ' Edge work.
            If loadStatus = 2 Then
                Me.Dispose(True) : Exit Sub
            End If



            'OPEN DATABASE
            Dbconnection = dbObj.OpenConnection(StdChoosen)
            ' Without a connection the fill calls below have nothing to read, so the form closes
            ' here.
            If IsNothing(Dbconnection) Then
                MsgBox(errDatabase, MsgBoxStyle.Critical, Me.Text)
                Me.Dispose(True) : Exit Sub
            End If

            FillArrayNumOfPullys()
            FillArraySection()
            ' Teeth counts and belt designations depend on the section, so FillArraySection must
            ' run before these two calls.
            FillArrayNoOfTeeths(SyncBelt.Section)
            FillArrayBeltDesignation(SyncBelt.Section)
            FillArrayTransmissionRatio()

            ' GetObject with no path attaches to a running Solid Edge; if none is running, the
            ' error goes to the Catch block.
            objApp = GetObject(, "SolidEdge.Application")
            objDoc = objApp.ActiveDocument

            If loadStatus = 0 Then
                ' The starting document type and count are stored for other code in the form to
                ' compare against.
                MyStartDocType = objApp.ActiveDocumentType
                MyStartDocCount = objApp.Documents.Count

                If ((objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igAssemblyDocument) Or (objApp.ActiveDocumentType = SolidEdge.Framework.Interop.DocumentTypeConstants.igSyncAssemblyDocument)) Then
                    ' An unsaved assembly has an empty Path, and the form refuses to start on it.
                    If (objDoc.Path = "") Then
                        MsgBox(AssemblyBeginErr, MsgBoxStyle.Critical, Me.Text)
                        Me.Dispose()
                        objDoc = Nothing : objApp = Nothing : Exit Sub
                    Else

                        If Not EditFlag Then
                            SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Yes
                        End If

                    End If

                Else
                    ' Any non-assembly document locks the assembly relation, in edit mode as well.
                    SyncBelt.Guide.AssemblyRelation = SEERSyncBeltGuide.SyncBeltAssemblyRelation.Locked
                End If
            End If

            LetAddRowValues()

            'BUILD FORMS ELEMENTS
            buildSELCalculationParameters()
            BuildPulleyDimensions1()
            BuildPulleyDimensions2()
            ' The results are calculated only after all grids exist, since the calculation fills
            ' them.
            Calculate_Results()

            ' From this point a later error no longer disposes the form in the Catch block.
            loadStatus = 1
            'SELECT DEFAULT BUTTON
            Me.AcceptButton = btnCalculate
            Me.CancelButton = btnCancel

            TabControl1.SelectTab(0)
            btnCalculate.Select()
            ' Width is the group width minus the scaled 2 times the grid's Left, leaving a margin
            ' on both sides. The height ratio works out to about 195/221 of the group's height
            ' whatever the DPI factor, so a group 221 pixels tall gives a grid about 195 tall.
            SELCalculationParameters.Width = groupCalculationParameters.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELCalculationParameters.Left)
            SELCalculationParameters.Height = groupCalculationParameters.Height * (FileUtils.SEDPIHelperScalePixelsX(195) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(221)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELPulleyDimensions1.Width = groupPulleyDimensions1.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELPulleyDimensions1.Left)
            ' The same pattern is used with each group's own ratio, here about 82/106 of the
            ' group's height.
            SELPulleyDimensions1.Height = groupPulleyDimensions1.Height * (FileUtils.SEDPIHelperScalePixelsX(82) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(106)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELPulleyDimensions2.Width = groupPulleyDimensions2.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELPulleyDimensions2.Left)
            SELPulleyDimensions2.Height = groupPulleyDimensions2.Height * (FileUtils.SEDPIHelperScalePixelsX(85) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(109)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELPulleyParameters1.Width = groupPullyParameters.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELPulleyParameters1.Left)
            SELPulleyParameters1.Height = groupPullyParameters.Height * (FileUtils.SEDPIHelperScalePixelsX(105) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(127)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELPulleyParameters2.Width = groupPullyParameters2.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELPulleyParameters2.Left)
            SELPulleyParameters2.Height = groupPullyParameters2.Height * (FileUtils.SEDPIHelperScalePixelsX(86) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(109)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELGeneralResults.Width = groupGeneralResults.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELGeneralResults.Left)
            SELGeneralResults.Height = groupGeneralResults.Height * (FileUtils.SEDPIHelperScalePixelsX(128) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(160)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELStrengthValidation.Width = GroupStrengthValidation.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELStrengthValidation.Left)
            SELStrengthValidation.Height = GroupStrengthValidation.Height * (FileUtils.SEDPIHelperScalePixelsX(175) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(237)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELFactors.Width = groupFactors.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELFactors.Left)
            SELFactors.Height = groupFactors.Height * (FileUtils.SEDPIHelperScalePixelsX(128) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(160)) / FileUtils.SEDPIHelperScalePixelsX(100)


            SELBeltDimensions.Width = groupBeltDimensions.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELBeltDimensions.Left)
            SELBeltDimensions.Height = groupBeltDimensions.Height * (FileUtils.SEDPIHelperScalePixelsX(233) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(264)) / FileUtils.SEDPIHelperScalePixelsX(100)

            SELGrooveDimensions.Width = groupGrooveDimensions.Width - ((FileUtils.SEDPIHelperScalePixelsX(2)) * SELGrooveDimensions.Left)
            SELGrooveDimensions.Height = groupGrooveDimensions.Height * (FileUtils.SEDPIHelperScalePixelsX(233) * FileUtils.SEDPIHelperScalePixelsX(100) / FileUtils.SEDPIHelperScalePixelsX(264)) / FileUtils.SEDPIHelperScalePixelsX(100)


            ' Each grid starts 15 scaled pixels below the top of its group box, clear of the
            ' caption.
            SELCalculationParameters.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELPulleyDimensions1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELPulleyDimensions2.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELPulleyParameters1.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELPulleyParameters2.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELGeneralResults.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            ' The strength grid is placed 7 scaled pixels below txtStrengthCheck, because that
            ' text box sits above it in the same group.
            SELStrengthValidation.Top = (FileUtils.SEDPIHelperScalePixelsX(7) + txtStrengthCheck.Top + txtStrengthCheck.Height)
            SELFactors.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELBeltDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)
            SELGrooveDimensions.Top = FileUtils.SEDPIHelperScalePixelsX(15)

            ' The styling calls come last so that they also cover controls created while building
            ' the grids.
            Globals.SetFlatStyleForAllButtons(Me)
            Globals.SetBackColorForAllTextBoxes(Me)

        Catch

            MsgBox(errGeneric, MsgBoxStyle.Information, Me.Text)
            ' An error after loading finished only shows the message and keeps the form open.
            If loadStatus <> 1 Then Me.Dispose(True)

        Finally

            ' Drops the Solid Edge references on every path out of the handler.
            objDoc = Nothing
            objApp = Nothing

        End Try

    End Sub


End Class
End Namespace
