Imports System.IO
Imports System.Windows.Forms
Imports Xunit

' The parts the gear calculators' Create writes beside a saved assembly in the host stand-in, read
' back from their files.
<Collection("The running host")>
Public Class ResultsTests
    Inherits RunningHost

    Public Sub New()
        SEERCommon.SEERReportClass.ReportFolder = mFolder
        SEERCommon.SEERReportClass.OpenReport = False
    End Sub

    ''' <summary>Shows the dialog, hands it to Change, clicks the buttons in turn (a button hides or closes the dialog as it does for a user), disposes it.</summary>
    Private Shared Sub Press(ByVal Dialog As Form, ByVal Change As Action(Of Form), ParamArray Buttons() As String)
        WithDialog(Dialog, Sub(f)
                               If Change IsNot Nothing Then Change(f)
                               For Each Name As String In Buttons
                                   CType(f.Controls.Find(Name, True)(0), Button).PerformClick()
                                   Application.DoEvents()
                               Next
                           End Sub)
    End Sub

    Private Function PartVariable(ByVal File As String, ByVal Name As String) As Double
        Return CDbl(SolidEdgeHost.DocumentFile.Load(Nothing, Path.Combine(mFolder, File)).Variables.Item(Name).Value)
    End Function

    ' A placed spur pair edited: the report (its material section opens the placed part) and then
    ' Update with a wider pinion rewrite the pinion's part file.
    <Fact>
    Public Sub SpurGearReportThenUpdateRewritesThePlacedPart()
        SpurGear.modIOVariables.stdChoosen = 2
        SpurGear.modIOVariables.EditFlag = False
        Press(New SpurGear.frmSpurGear(), Nothing, "btnCreate")
        Assert.Equal(0.03, PartVariable("Part1.par", "GW"), 9)

        Dim Assembly As Object = mHost.ActiveDocument
        Assembly.SelectSet.Add(Assembly.Occurrences.Item(1))
        SpurGear.modIOVariables.EditFlag = True
        mHost.DisplayAlerts = False
        Press(New SpurGear.frmSpurGear(),
              Sub(f) Field(f, "SpurGear").FaceWidthP = 0.04,
              "btnCalculate", "btnSaveAs", "btnCreate")

        Assert.True(File.Exists(Path.Combine(mFolder, "Spur_Gear_Report.html")))
        Assert.Equal(0.04, PartVariable("Part1.par", "GW"), 9)
    End Sub

    ' The default worm pair has a two-start worm (z1 = 2): the worm part gets two thread starts.
    <Fact>
    Public Sub TwoStartWormGivesATwoStartPart()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        Press(New WormGear.frmWormGear(), Nothing, "btnCreate")
        Assert.Equal(2.0, PartVariable("Part1.par", "NoOfTeeth"), 9)
    End Sub

End Class
