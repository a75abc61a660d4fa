Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class ShaftTests

    ' The shaft model the dialog works on (a shared field of the form).
    Friend Shared Function ShaftModel() As Object
        Return GetType(Shaft.frmShaft).GetField("mShaft", BindingFlags.NonPublic Or BindingFlags.Static).GetValue(Nothing)
    End Function

    ' Opens the shaft dialog as command 1 does (a new design, ISO) in a host with a saved assembly,
    ' activates it (the dialog builds its lists on the first activation), runs the steps, closes it.
    ' The assembly and the last inputs are kept in the folder given, else in a new one.
    Friend Shared Sub WithShaftDialog(ByVal steps As Action(Of Shaft.frmShaft), ByRef asm As Object, Optional ByVal folder As String = Nothing)
        If folder Is Nothing Then folder = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Try
            asm = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Shaft.StartUpStub.stdChoosen = 2
            Shaft.modGlobalVariables.EditFlag = False
            Dim frm As New Shaft.frmShaft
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

    ' The default shaft (six sections, supports at both ends, a load of 0 N) carries only its own
    ' weight: the reactions in the XY plane are those of the section weights by hand, none in XZ.
    ' Create makes the part from the template with the section sizes in mm.
    <Fact>
    Public Sub DefaultShaftReactionsAreItsWeightAndCreateMakesThePart()
        Dim asm As Object = Nothing
        Dim r1, r2, r1z As Double
        WithShaftDialog(Sub(frm)
                            frm.btnCalculate.PerformClick()
                            Dim m As Object = ShaftModel()
                            r1 = m.Supports(1).Reaction_XYPlane
                            r2 = m.Supports(2).Reaction_XYPlane
                            r1z = m.Supports(1).Reaction_XZPlane
                            frm.btnCreate.PerformClick()
                        End Sub, asm)
        Dim d() As Double = {22, 28, 34, 40, 30, 25}
        Dim l() As Double = {34, 20, 8, 6, 40, 12}
        Dim weight, moment, x As Double
        For i As Integer = 0 To 5
            Dim w As Double = Math.PI / 4 * d(i) ^ 2 * l(i) * 0.000000001 * 7850 * 9.81
            weight += w
            moment += w * (x + l(i) / 2)
            x += l(i)
        Next
        Assert.Equal(moment / x, r2, 2)
        Assert.Equal(weight - moment / x, r1, 2)
        Assert.Equal(0.0, r1z, 6)

        Assert.Equal(1, CInt(asm.Occurrences.Count))
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim part As Object = host.Documents.Open(asm.Occurrences.Item(1).OccurrenceFileName)
            Assert.Equal(0.034, CDbl(part.Variables.Item("shbase_l_1").Value), 6)
            Assert.StartsWith("SEERSH", CStr(part.Properties.Item("Custom").Item("SEER_Parameters").Value))
        Finally
            host.Quit()
        End Try
    End Sub

    ' A shaft whose first support sits half a millimetre off a whole one (12.5 mm) has the
    ' deflections of one whose support sits at 12.4 mm, within a few percent.
    <Fact>
    Public Sub SupportOffAWholeMillimetreKeepsTheDeflections()
        Dim atLoad(1) As Double
        Dim position() As Double = {0.0124, 0.0125}
        For i As Integer = 0 To 1
            Dim n As Integer = i
            WithShaftDialog(Sub(frm)
                                Dim m As Object = ShaftModel()
                                m.Supports(1).SupportDistance = position(n)
                                m.Loads(1).RadialForce_XYPlane = 500
                                frm.btnCalculate.PerformClick()
                                ' The deflection curve, one sample a millimetre; the load sits at 58 mm.
                                Dim curve() As Double = GetType(Shaft.frmShaft).GetField("arrDeflection_XY", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(frm)
                                atLoad(n) = curve(58)
                            End Sub, Nothing)
        Next
        Assert.NotEqual(0.0, atLoad(0))
        Assert.InRange(atLoad(1) / atLoad(0), 0.9, 1.1)
    End Sub

    ' The dialog opens again on the section chosen at the last Create and lists that section's
    ' parameters (section 3 is 34 mm thick, section 1 22 mm).
    <Fact>
    Public Sub ReopenedDialogListsTheChosenSection()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Dim section As String = Nothing
        Dim diameter As String = Nothing
        WithShaftDialog(Sub(frm)
                            frm.cboSection.SelectedIndex = 2
                            frm.btnCreate.PerformClick()
                        End Sub, Nothing, folder)
        WithShaftDialog(Sub(frm)
                            section = frm.cboSection.Text
                            Dim grid As DataGridView = CType(frm.SELShaftParameters.Controls(0), DataGridView)
                            diameter = CStr(grid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Diameter").Cells(1).Value)
                        End Sub, Nothing, folder)
        Assert.Equal("3", section)
        Assert.Equal("34.00 mm", diameter)
    End Sub

    ' Report writes the inputs (sections, supports, loads) and the results of both planes.
    <Fact>
    Public Sub ReportHoldsTheInputsAndTheResults()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERReportClass.ReportFolder = folder
        SEERCommon.SEERReportClass.OpenReport = False
        Dim asm As Object = Nothing
        WithShaftDialog(Sub(frm)
                            frm.btnCalculate.PerformClick()
                            frm.btnSaveAs.PerformClick()
                        End Sub, asm)
        Dim html As String = File.ReadAllText(Path.Combine(folder, "Shaft_Report.html"))
        Assert.Contains("<h2>Shaft Parameters</h2>", html)
        Assert.Contains("6. Section type", html)
        Assert.Contains("<h2>Supports</h2>", html)
        Assert.Contains("<h2>XY plane</h2>", html)
        Assert.Contains("Reaction at support 2", html)
    End Sub

    ' Calculate with the host gone passes its error on to the button, which shows it.
    <Fact>
    Public Sub CalculateWithoutTheHostPassesItsErrorOn()
        Dim failure As Exception = Nothing
        WithShaftDialog(Sub(frm)
                            GetObject(, "SolidEdge.Application").Quit()
                            Try
                                GetType(Shaft.frmShaft).GetMethod("Calculations", BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(frm, New Object() {True})
                            Catch ex As TargetInvocationException
                                failure = ex.InnerException
                            End Try
                        End Sub, Nothing)
        Assert.NotNull(failure)
    End Sub

End Class
