Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class BeamTests

    ' Opens the beam dialog as command 12 does (a new design, ISO) in a host with a saved assembly,
    ' activates it (the beam picture is made on the first activation), runs the steps, closes it.
    Friend Shared Sub WithBeamDialog(ByVal steps As Action(Of Beam.frmBeams), ByRef asm As Object)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Try
            asm = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Beam.modStartUpStub.StdChoosen = 2
            Beam.modGlobal.EditFlag = False
            Dim frm As New Beam.frmBeams
            AddHandler frm.Shown, Sub()
                                      Try
                                          GetType(Form).GetMethod("OnActivated", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, New Object() {EventArgs.Empty})
                                          steps(frm)
                                      Finally
                                          If Not frm.IsDisposed Then frm.Close()
                                      End Try
                                  End Sub
            Try
                frm.ShowDialog()
            Catch ex As ObjectDisposedException
                ' The dialog disposes itself when it closes, before ShowDialog returns.
            End Try
        Finally
            host.Quit()
        End Try
    End Sub

    ' The default beam (1 m, rectangle 40 x 30 mm with a 30 x 20 mm cut-out, steel, simply
    ' supported at both ends, a load of 0 N) carries its own weight: each support takes half of it,
    ' and the shear force is zero at mid-span. Create makes the part from the section template.
    <Fact>
    Public Sub DefaultBeamCarriesItsWeightOnBothSupportsAndCreateMakesThePart()
        Dim asm As Object = Nothing
        Dim r1, r2, shearAtMiddle, shearAtStart As Double
        WithBeamDialog(Sub(frm)
                           frm.btnCalculate.PerformClick()
                           Dim m As Object = Beam.frmBeams.BeamsModel()
                           r1 = m.Item(1).Reaction_XYPlane
                           r2 = m.Item(2).Reaction_XYPlane
                           shearAtMiddle = Beam.modForceGraph.GetForceValuesForXYPlane(500, 1)
                           shearAtStart = Beam.modForceGraph.GetForceValuesForXYPlane(1, 1)
                           frm.btnCreate.PerformClick()
                       End Sub, asm)
        Dim weight As Double = (0.04 * 0.03 - 0.03 * 0.02) * 1.0 * 7850 * 9.81
        Assert.Equal(weight / 2, r1, 3)
        Assert.Equal(weight / 2, r2, 3)
        Assert.Equal(0.0, shearAtMiddle, 3)
        Assert.Equal(weight / 2 - weight / 1000, shearAtStart, 3)

        Assert.Equal(1, CInt(asm.Occurrences.Count))
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim part As Object = host.Documents.Open(asm.Occurrences.Item(1).OccurrenceFileName)
            Assert.Equal(1.0, CDbl(part.Variables.Item("Section_Length").Value), 6)
            Assert.Equal(0.03, CDbl(part.Variables.Item("Cut_Out_Width").Value), 6)
            Assert.StartsWith("SEERBE2#ER#3#ER#", CStr(part.Properties.Item("Custom").Item("SEER_Parameters").Value))
        Finally
            host.Quit()
        End Try
    End Sub

    ' The moment of inertia about the YY axis (the axis of symmetry) of a trapezoid (base 100, top
    ' 60, height 40 mm) and of an I-section whose top flange (100 x 10 mm) is wider than its bottom
    ' flange (80 x 10 mm), web 8 mm, height 200 mm: every part is centred on that axis.
    <Fact>
    Public Sub TrapezoidAndUnequalFlangeISectionGiveTheirMomentOfInertiaYY()
        Dim trapezoid, iSection As Double
        WithBeamDialog(Sub(frm)
                           Dim s As Object = Beam.frmBeams.BeamsModel().Section1
                           s.SectionType = Beam.BeamSections.eSectionTpe.Trapezoidal
                           s.Width = 0.1 : s.TopWidth = 0.06 : s.Height = 0.04
                           frm.btnCalculate.PerformClick()
                           trapezoid = s.MomentOfInertia_YY
                           s.SectionType = Beam.BeamSections.eSectionTpe.I_Beam
                           s.Width = 0.08 : s.TopWidth = 0.1 : s.Height = 0.2 : s.FlangeThickness = 0.01 : s.WebThickness = 0.008
                           frm.btnCalculate.PerformClick()
                           iSection = s.MomentOfInertia_YY
                       End Sub, Nothing)
        Assert.Equal(40 * (100 + 60) * (100 ^ 2 + 60 ^ 2) / 48, trapezoid, 3)
        Assert.Equal(10 * 80 ^ 3 / 12 + 10 * 100 ^ 3 / 12 + 180 * 8 ^ 3 / 12, iSection, 3)
    End Sub

End Class
