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

End Class
