Imports System.IO
Imports System.Text.RegularExpressions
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

    ' Face widths chosen in the options to be designed by the calculation are reported in the
    ' general results, the pinion's (48 mm) in its block and the gear's (45 mm) in the gear's.
    <Fact>
    Public Sub SpurGearReportGivesEachGearItsDesignedFaceWidth()
        SpurGear.modIOVariables.stdChoosen = 2
        SpurGear.modIOVariables.EditFlag = False
        Dim Clock As Timer = Answering(Function(Open)
                                           If Not TypeOf Open Is SpurGear.frmSpurGearGuide Then Return False
                                           CType(Open, SpurGear.frmSpurGearGuide).optionFacewidthValues_1.Checked = True
                                           CType(Open, SpurGear.frmSpurGearGuide).btnOk.PerformClick()
                                           Return True
                                       End Function)
        Press(New SpurGear.frmSpurGear(),
              Sub(f) Clock.Start(),
              "btnOptions", "btnCalculate", "btnSaveAs")
        Clock.Dispose()

        Dim Report As String = File.ReadAllText(Path.Combine(mFolder, "Spur_Gear_Report.html"))
        Dim Results As String = Report.Substring(Report.IndexOf("<h2>General results</h2>"))
        Dim Rows = Regex.Matches(Results.Substring(0, Results.IndexOf("<h2>", 5)), "<tr><td>Face width</td><td>([^<]*)</td>")
        Assert.Equal({"48.00 mm", "45.00 mm"}, Rows.Cast(Of Match)().Select(Function(m) m.Groups(1).Value))
    End Sub

    ' Update of a bevel pair with no gear selected: the part step stops at the empty selection and
    ' throws to Create's handler, which reports it.
    <Fact>
    Public Sub BevelGearUpdateWithNothingSelectedFails()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        ' A message box the part step may show is closed.
        Dim Clock As Timer = Answering(Function(Open)
                                           If Open.GetType().Name <> "MessageBoxForm" Then Return False
                                           Open.Close()
                                           Return True
                                       End Function)
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                BevelGear.modIOVariables.EditFlag = True
                Clock.Start()
                Try
                    Assert.ThrowsAny(Of Exception)(Sub() CType(f, Object).CreatePart(New String(1) {}))
                Finally
                    Clock.Dispose()
                    BevelGear.modIOVariables.EditFlag = False
                End Try
            End Sub)
    End Sub

    ' The bevel report's results asked for with no document open: the error goes to the report's
    ' caller instead of leaving the rows half written and the last row index unchanged.
    <Fact>
    Public Sub BevelGearReportResultsWithNoDocumentFail()
        BevelGear.modIOVariables.stdChoosen = 2
        BevelGear.modIOVariables.EditFlag = False
        WithDialog(New BevelGear.frmBevelGear(),
            Sub(f)
                mHost.ActiveDocument.Close()
                Dim Args() As Object = {New SEERCommon.SEERReportClass.SubSectionStructure(0) {}, New SEERCommon.SEERReportClass.RowStructure(0) {}, 0, -1}
                Assert.Throws(Of Reflection.TargetInvocationException)(Function() f.GetType().GetMethod("InitializeReportFor_Results", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(f, Args))
            End Sub)
    End Sub

    ' Update of a worm pair with no part selected: the part step stops at the empty selection and
    ' throws to Create's handler, which reports it, instead of modelling whatever document is active.
    <Fact>
    Public Sub WormGearUpdateWithNothingSelectedFails()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        Dim Clock As Timer = Answering(Function(Open)
                                           If Open.GetType().Name <> "MessageBoxForm" Then Return False
                                           Open.Close()
                                           Return True
                                       End Function)
        WithDialog(New WormGear.frmWormGear(),
            Sub(f)
                WormGear.modIOVariables.EditFlag = True
                Clock.Start()
                Try
                    Assert.ThrowsAny(Of Exception)(Sub() CType(f, Object).CreatePart())
                Finally
                    Clock.Dispose()
                    WormGear.modIOVariables.EditFlag = False
                End Try
            End Sub)
    End Sub

    ' The default worm pair has a two-start worm (z1 = 2): the worm part gets two thread starts.
    <Fact>
    Public Sub TwoStartWormGivesATwoStartPart()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        Press(New WormGear.frmWormGear(), Nothing, "btnCreate")
        Assert.Equal(2.0, PartVariable("Part1.par", "NoOfTeeth"), 9)
    End Sub

    ' A worm pair of lead direction 1 edited: Update rebuilds the wheel with the helix angle it was
    ' created with.
    <Fact>
    Public Sub EditedWormWheelKeepsItsHelixHand()
        WormGear.modIOVariables.StdChoosen = 2
        WormGear.modIOVariables.EditFlag = False
        Press(New WormGear.frmWormGear(), Sub(f) Field(f, "WormGear").LeadAngleDirectionInput = 1, "btnCalculate", "btnCreate")
        Dim Created As Double = PartVariable("Part2.par", "HA")

        Dim Assembly As Object = mHost.ActiveDocument
        Assembly.SelectSet.Add(Assembly.Occurrences.Item(1))
        WormGear.modIOVariables.EditFlag = True
        mHost.DisplayAlerts = False
        Press(New WormGear.frmWormGear(), Nothing, "btnCreate")
        Assert.Equal(Created, PartVariable("Part2.par", "HA"), 9)
    End Sub

End Class
