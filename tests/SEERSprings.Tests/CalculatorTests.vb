Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' The cam, compression spring and extension spring dialogs as their Start routines open them (new
' design, ANSI standard) in a host stand-in whose active document is a saved assembly, with the
' last inputs kept in a file of the test: Calculate on the default design, then the model routine
' of Create on the calculator's template part.
<Collection("The running host")>
Public Class CalculatorTests
    Inherits RunningHost

    ''' <summary>Opens the template part as the active document, as CreatePart does.</summary>
    Private Function Template(ByVal Name As String) As Object
        ' The template path is built from the test run's base directory, so the parts must sit
        ' under SEER\Templates there; the returned document is the one the variables are read back
        ' from.
        Return mHost.Documents.Add("SolidEdge.PartDocument", Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SEER", "Templates", Name))
    End Function

    ''' <summary>
    ''' Length variables hold metres; times 1000 gives millimetres, so a Value of 0.025 reads as 25.
    ''' </summary>
    Private Shared Function Millimetres(ByVal Doc As Object, ByVal Name As String) As Double
        Return CDbl(Doc.Variables.Item(Name).Value) * 1000
    End Function

    ''' <summary>Types the text into the value cell of the grid's row with the caption, as a user does.</summary>
    Friend Shared Function Typed(ByVal Dialog As Form, ByVal GridName As String, ByVal Caption As String, ByVal Text As String) As String
        ' The grid is taken as Controls(0) of the named control and the row is found by its
        ' caption in column 0; First throws when no row has that caption, which fails the test.
        Dim lGrid As DataGridView = CType(Dialog.Controls.Find(GridName, True)(0).Controls(0), DataGridView)
        Dim lRow As DataGridViewRow = lGrid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = Caption)
        ' The value returned is what the cell shows once DoEvents has let the dialog handle the
        ' change, so a refused entry reads back as the kept value.
        lRow.Cells(1).Value = Text
        Application.DoEvents()
        Return CStr(lRow.Cells(1).Value)
    End Function

    ''' <summary>
    ''' Default cam, new design: after Calculate the rise segments' peak velocities must follow the
    ''' simple harmonic formula, and the model routine must write the block's dimensions into the
    ''' cam template.
    ''' </summary>
    <Fact>
    Public Sub TheDefaultCamRisesWithTheSimpleHarmonicVelocityAndIsBuiltOnItsTemplate()
        ' These module flags are shared state read when the dialog opens, so each test sets them
        ' before constructing its dialog; a value left by another test would change the standard
        ' or mode it opens in.
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As New Cam.frmCams32()
        ' Show rather than ShowDialog keeps the test thread free; DoEvents lets Load run before
        ' any button is pressed.
        lDialog.Show()
        Application.DoEvents()
        Press(lDialog, "btnCalculate")

        ' Segment 2 rises from 10 to 25 mm over 120 degrees at 157.08 rad/s: v = pi h w / (2 b).
        Dim lBeta As Double = 2 * Math.PI / 3
        ' With h = 0.015 m, w = 157.08 rad/s and b = 2.0944 rad this is 7.402 / 4.189, about
        ' 1.767, checked to 3 places.
        Assert.Equal(Math.PI * 0.015 * 157.08 / (2 * lBeta), lDialog.Cam(2).MaxVelocity, 3)
        ' The segment read as Cam(1) rises 10 mm over the same 120 degrees, so its peak is two
        ' thirds of the one above, about 1.178.
        Assert.Equal(Math.PI * 0.01 * 157.08 / (2 * lBeta), lDialog.Cam(1).MaxVelocity, 3)

        Dim lPart As Object = Template("SEER_Cam.par")
        ' ModelABlock returns 0S on success; SD, SL and CamWidth then hold the default design's
        ' dimensions in metres.
        Assert.Equal(0S, lDialog.ModelABlock())
        Assert.Equal(25.0, Millimetres(lPart, "SD"), 6)
        Assert.Equal(40.0, Millimetres(lPart, "SL"), 6)
        Assert.Equal(12.0, Millimetres(lPart, "CamWidth"), 6)
        ' The CamProfile extrusion must not be suppressed, so the profile is part of the built
        ' model.
        Assert.False(CBool(lPart.Models.Item(1).ExtrudedProtrusions.Item("CamProfile").Suppress))
    End Sub

    ''' <summary>
    ''' Default compression spring: the rate and Wahl factor are recomputed from the calculated wire
    ''' and mean diameters, and the template part must receive those dimensions and coil counts.
    ''' </summary>
    <Fact>
    Public Sub TheDefaultCompressionSpringHasTheRateAndStressFactorOfItsDimensionsAndIsBuiltOnItsTemplate()
        CompressionSpring.modIOVariables.stdChoosen = 1
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New CompressionSpring.frmCompressionSpring32()
        lDialog.Show()
        Application.DoEvents()
        Press(lDialog, "btnCalculate")
        ' Field reads the calculator object by reflection; it is late-bound, so its members are
        ' resolved at run time.
        Dim lSpring As Object = Field(lDialog, "CompressionSpring")

        ' Music wire, d 6 mm, D = OD - d = 31.5 mm, 6 active coils, G 81370 MPa.
        Dim d As Double = lSpring.WireDiaResult * 1000
        Dim D_ As Double = lSpring.MeanDiameterResult * 1000
        Assert.Equal(6.0, d, 6)
        Assert.Equal(37.5 - 6.0, D_, 6)
        Dim C As Double = D_ / d
        ' k = G d^4 / (8 D^3 n): with d 6, D 31.5 and n 6 this is 81370 x 1296 / (8 x 31255.9 x
        ' 6), about 70.29.
        Assert.Equal(81370 * d ^ 4 / (8 * D_ ^ 3 * 6), CDbl(lSpring.SpringConstant), 2)
        ' With C = 31.5 / 6 = 5.25 the Wahl factor is 20 / 17 + 0.615 / 5.25, about 1.294.
        Assert.Equal((4 * C - 1) / (4 * C - 4) + 0.615 / C, CDbl(lSpring.WahlsStressFactor), 3)
        ' The failure list holds reason numbers between ## marks; the default design must give
        ' just 0.
        Assert.Equal("##0##", CStr(Field(lDialog, "FailureReasonNumbers")))

        Dim lPart As Object = Template("SEER_CSpringLeft.par")
        ' Unlike the cam's, this ModelABlock is handed the part's full path.
        Assert.Equal(0S, lDialog.ModelABlock(CStr(lPart.FullName)))
        Assert.Equal(6.0, Millimetres(lPart, "d"), 6)
        ' D1 takes the outside diameter, 37.5 mm, not the mean 31.5.
        Assert.Equal(37.5, Millimetres(lPart, "D1"), 6)
        Assert.Equal(lSpring.LengthAtPreloadResult * 1000, Millimetres(lPart, "L1"), 6)
        Assert.Equal(6.0, CDbl(lPart.Variables.Item("n").Value), 9)
        ' nt, 8, is two more than the 6 active coils.
        Assert.Equal(8.0, CDbl(lPart.Variables.Item("nt").Value), 9)
    End Sub

    ''' <summary>
    ''' Preload raised to 1000 on the calculator object before Calculate: reason 15 must be in the
    ''' failure list and the failure button enabled.
    ''' </summary>
    <Fact>
    Public Sub ACompressionSpringWhosePreloadExceedsItsLoadFailsForThatReason()
        CompressionSpring.modIOVariables.stdChoosen = 1
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New CompressionSpring.frmCompressionSpring32()
        lDialog.Show()
        Application.DoEvents()
        Dim lSpring As Object = Field(lDialog, "CompressionSpring")
        lSpring.Preload = 1000.0

        Press(lDialog, "btnCalculate")

        ' Splitting on ## with empty entries dropped turns the list into whole numbers, so
        ' Contains matches 15 itself and not a number that merely holds those digits.
        Assert.Contains("15", CStr(Field(lDialog, "FailureReasonNumbers")).Split({"##"}, StringSplitOptions.RemoveEmptyEntries))
        Assert.True(CType(lDialog.Controls.Find("btnDisplayFailuerForm", True)(0), Button).Enabled)
    End Sub

    ''' <summary>
    ''' Default extension spring: the diameters must follow from the 30 mm outside diameter, and the
    ''' template must get the wire diameter, outside diameter and coils.
    ''' </summary>
    <Fact>
    Public Sub TheDefaultExtensionSpringHasTheStressFactorOfItsDimensionsAndIsBuiltOnItsTemplate()
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New ExtensionSpring.frmExtensionSpring()
        lDialog.Show()
        Application.DoEvents()
        Press(lDialog, "btnCalculate")
        Dim lSpring As Object = lDialog.ExtensionSpring

        ' Outside diameter 30 mm: D = OD - d, ID = OD - 2 d.
        Dim d As Double = lSpring.WireDiaResult * 1000
        Dim D_ As Double = lSpring.MeanDiameterResult * 1000
        Assert.Equal(30.0 - d, D_, 6)
        Assert.Equal(30.0 - 2 * d, lSpring.InsideDiameterResult * 1000, 6)
        Dim C As Double = D_ / d
        Assert.Equal((4 * C - 1) / (4 * C - 4) + 0.615 / C, CDbl(lSpring.WahlCorrectionFactor), 3)

        Dim lPart As Object = Template("SEER_ESpring_AB_R.par")
        Assert.Equal(0S, lDialog.ModelABlock(CStr(lPart.FullName)))
        Assert.Equal(d, Millimetres(lPart, "d"), 6)
        ' D + d gives back the outside diameter, 30 mm.
        Assert.Equal(D_ + d, Millimetres(lPart, "D1"), 6)
        ' n is written as one less than the total coils calculated.
        Assert.Equal(lSpring.TotalCoilsResult - 1, CDbl(lPart.Variables.Item("n").Value), 9)
    End Sub
    ''' <summary>Shows the dialog modally and runs the steps once it is shown, then closes it.</summary>
    Private Shared Sub RunDialog(ByVal Dialog As Form, ByVal Steps As Action)
        ' The steps run from Shown, inside the modal loop, so clicks and CreatePart act on a fully
        ' opened dialog; the Finally closes it so ShowDialog can return.
        AddHandler Dialog.Shown, Sub()
                                     Try
                                         Steps()
                                     Finally
                                         If Not Dialog.IsDisposed Then Dialog.Close()
                                     End Try
                                 End Sub
        Try
            ' If the steps leave the dialog disposed, ShowDialog may raise
            ' ObjectDisposedException; it is swallowed so the asserts after RunDialog decide the
            ' test.
            Dialog.ShowDialog()
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ''' <summary>
    ''' A spring created with 7 active coils is placed, selected and reopened in edit mode: the
    ''' dialog must show 7, and Create must rewrite the same file with 9 coils instead of adding an
    ''' occurrence.
    ''' </summary>
    <Fact>
    Public Sub AnEditedCompressionSpringReopensWithItsSavedInputsAndUpdatesItsPart()
        Dim lAsm As Object = mHost.ActiveDocument
        CompressionSpring.modIOVariables.stdChoosen = 1
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lNew As New CompressionSpring.frmCompressionSpring32()
        ' Assigned inside the lambda, so the path from CreatePart is still there after the dialog
        ' is gone.
        Dim lFile As String = ""
        RunDialog(lNew, Sub()
                            Field(lNew, "CompressionSpring").ActiveCoils = 7.0
                            Press(lNew, "btnCalculate")
                            lFile = lNew.CreatePart()
                        End Sub)
        Assert.True(File.Exists(lFile))
        ' Placing the created part makes it occurrence 1, which is then selected for the edit run.
        lAsm.Occurrences.AddWithTransform(lFile, 0, 0, 0, 0, 0, 0)

        lAsm.SelectSet.Add(lAsm.Occurrences.Item(1))
        ' Set only after the selection, so the edit dialog finds the placed spring; the 7 read
        ' back in its steps shows its inputs came from that part.
        CompressionSpring.modIOVariables.EditFlag = True
        Dim lEdit As New CompressionSpring.frmCompressionSpring32()
        Dim lCoils As Double
        Dim lEdited As String = ""
        RunDialog(lEdit, Sub()
                             Dim lSpring As Object = Field(lEdit, "CompressionSpring")
                             lCoils = lSpring.ActiveCoils
                             lSpring.ActiveCoils = 9.0
                             Press(lEdit, "btnCalculate")
                             lEdited = lEdit.CreatePart()
                         End Sub)

        Assert.Equal(7.0, lCoils, 9)
        Assert.Equal(lFile, lEdited)
        ' Still one occurrence: the update rewrote the placed part in place.
        Assert.Equal(1, CInt(lAsm.Occurrences.Count))
        Dim lPart As Object = mHost.Documents.Open(lFile)
        Assert.Equal(9.0, CDbl(lPart.Variables.Item("n").Value), 9)
        ' Only the leading text of the saved-parameters property is checked.
        Assert.StartsWith("SEERCS1#ER#", CStr(lPart.Properties.Item("Custom").Item("SEER_Parameters").Value))
    End Sub

    ''' <summary>
    ''' Standards 3 and 4 load their own material tables: the first material's constants are checked
    ''' after Load, then each design must calculate.
    ''' </summary>
    <Fact>
    Public Sub TheSpringDialogsLoadTheirFirstMaterialAndCalculateInTheDinAndJisStandards()
        CompressionSpring.modIOVariables.stdChoosen = 3
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lCompression As New CompressionSpring.frmCompressionSpring32()
        lCompression.Show()
        Application.DoEvents()
        ' EN 10270-1 SL: G 81500 MPa, wires from 1 mm.
        Assert.False(lCompression.IsDisposed)
        Assert.Equal(81500.0, CompressionSpring.modFillCombo.ModulusOfRigidity)
        Assert.Equal(0.001, CDbl(CompressionSpring.modFillCombo.ArrayWireDia(0)), 9)
        Press(lCompression, "btnCalculate")
        Assert.Equal("##0##", CStr(Field(lCompression, "FailureReasonNumbers")))
        lCompression.Dispose()

        ExtensionSpring.modIOVariables.stdChoosen = 4
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lExtension As New ExtensionSpring.frmExtensionSpring()
        lExtension.Show()
        Application.DoEvents()
        ' JIS G3521 SW-A: G 78500 MPa, initial stress share 30 %.
        Assert.False(lExtension.IsDisposed)
        Assert.Equal(78500.0, ExtensionSpring.modFillCombo.ModulusOfRigidity)
        Assert.Equal(30.0, ExtensionSpring.modFillCombo.ReduceInitialTension)
        Press(lExtension, "btnCalculate")
        ' A positive wire diameter and an enabled Create show the calculation ended without a
        ' failure that turns Create off.
        Assert.True(lExtension.ExtensionSpring.WireDiaResult > 0)
        Assert.True(CType(lExtension.Controls.Find("btnCreate", True)(0), Button).Enabled)
    End Sub
    ' A negative or empty entry is refused by the calculator's property: the cell shows the kept
    ' value again and Calculate works on it.
    <Fact>
    Public Sub ACamRefusesANegativeOrEmptyPitchRadiusAndKeepsItsValue()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As New Cam.frmCams32()
        lDialog.Show()
        Application.DoEvents()
        ' The first entry sets 80 so the refusals after it have a known value to keep; the cell
        ' shows it as 80.00 mm.
        Assert.Equal("80.00 mm", Typed(lDialog, "SELCamParameters", "Pitch radius", "80"))
        Assert.Equal("80.00 mm", Typed(lDialog, "SELCamParameters", "Pitch radius", "-5"))
        Assert.Equal("80.00 mm", Typed(lDialog, "SELCamParameters", "Pitch radius", ""))
        Press(lDialog, "btnCalculate")
        ' PitchRadius is kept in metres: 80 mm reads 0.08.
        Assert.Equal(0.08, lDialog.Cam.PitchRadius, 9)
    End Sub

    ' The drawn profile holds every point of the modelled one but its first (0 degrees) and its
    ' closing point (360 degrees), and its extents take in the last of them.
    <Fact>
    Public Sub TheDrawnCamProfileKeepsEveryPointOfTheModelledOne()
        Cam.modIOVariables.StdChoosen = 1
        Cam.modIOVariables.EditFlag = False
        Dim lDialog As New Cam.frmCams32()
        lDialog.Show()
        Application.DoEvents()
        Press(lDialog, "btnCalculate")

        Dim lCount As Integer = Cam.modProfileDrawing.pointArrayCounter
        ' Integer division: a modelCounter of 724, for example, must give 360 drawn points.
        Assert.Equal(Cam.modIOVariables.modelCounter \ 2 - 2, lCount)
        Dim lLast As Cam.modProfileDrawing.pointStructure = Cam.modProfileDrawing.pointArray(lCount - 1)
        ' InRange is inclusive, so a last point lying exactly on an extent passes.
        Assert.InRange(lLast.X_Coordinate, Cam.modProfileDrawing.maxNX, Cam.modProfileDrawing.maxPX)
        Assert.InRange(lLast.Y_Coordinate, Cam.modProfileDrawing.maxNY, Cam.modProfileDrawing.maxPY)
    End Sub

    <Fact>
    Public Sub ACompressionSpringRefusesANegativeOrEmptyCoilCountAndKeepsItsValue()
        CompressionSpring.modIOVariables.stdChoosen = 1
        CompressionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New CompressionSpring.frmCompressionSpring32()
        lDialog.Show()
        Application.DoEvents()
        ' The coil count is shown as a bare number, with no unit or decimals.
        Assert.Equal("7", Typed(lDialog, "SELInputs", "Active coils", "7"))
        Assert.Equal("7", Typed(lDialog, "SELInputs", "Active coils", "-5"))
        Assert.Equal("7", Typed(lDialog, "SELInputs", "Active coils", ""))
        Press(lDialog, "btnCalculate")
        Assert.Equal(7.0, CDbl(Field(lDialog, "CompressionSpring").ActiveCoils), 9)
    End Sub

    <Fact>
    Public Sub AnExtensionSpringRefusesANegativeOrEmptyOutsideDiameterAndKeepsItsValue()
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New ExtensionSpring.frmExtensionSpring()
        lDialog.Show()
        Application.DoEvents()
        ' The cell shows the value in millimetres with two decimals, while the calculator keeps
        ' metres, as the last assert reads 0.032.
        Assert.Equal("32.00 mm", Typed(lDialog, "SELInputDimensions", "Outside diameter", "32"))
        Assert.Equal("32.00 mm", Typed(lDialog, "SELInputDimensions", "Outside diameter", "-5"))
        Assert.Equal("32.00 mm", Typed(lDialog, "SELInputDimensions", "Outside diameter", ""))
        Press(lDialog, "btnCalculate")
        Assert.Equal(0.032, CDbl(lDialog.ExtensionSpring.OutsideDiameter), 9)
    End Sub
    ' A minimum force above the maximum one leaves a negative deflection at the minimum force:
    ' reason 3, the failure list is offered and Create stays off.
    <Fact>
    Public Sub AnExtensionSpringWhoseMinimumForceExceedsItsMaximumFailsAndCannotBeCreated()
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lDialog As New ExtensionSpring.frmExtensionSpring()
        lDialog.Show()
        Application.DoEvents()
        ' MinimumForce is set straight on the calculator after Load, not through the input list.
        lDialog.ExtensionSpring.MinimumForce = 2000.0

        Press(lDialog, "btnCalculate")

        Assert.Contains("3", CStr(Field(lDialog, "FailureReasonNumbers")).Split({"##"}, StringSplitOptions.RemoveEmptyEntries))
        Assert.True(CType(lDialog.Controls.Find("btnDisplayFailuerForm", True)(0), Button).Enabled)
        ' A failed design must leave Create disabled while the failure list is offered.
        Assert.False(CType(lDialog.Controls.Find("btnCreate", True)(0), Button).Enabled)
    End Sub
End Class
