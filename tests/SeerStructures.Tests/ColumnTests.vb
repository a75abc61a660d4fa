Imports System.IO
Imports Xunit

' The dialogs are modal WinForms windows: one test at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Public Class ColumnTests

    ' Opens the column dialog as command 13 does (a new design, ISO) in a host with a saved
    ' assembly, runs the given steps once it is shown, and closes it.
    Friend Shared Sub WithColumnDialog(ByVal steps As Action(Of Column.frmColumns), ByRef asm As Object)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Try
            asm = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Column.modStartUpStub.StdChoosen = 2
            Column.modIOVariables.EditFlag = False
            Dim frm As New Column.frmColumns
            AddHandler frm.Shown, Sub()
                                      Try
                                          steps(frm)
                                      Finally
                                          If Not frm.IsDisposed Then frm.Close()
                                      End Try
                                  End Sub
            Try
                frm.ShowDialog()
            Catch ex As ObjectDisposedException
                ' The dialog disposes itself when it closes (FormClosed), before ShowDialog returns.
            End Try
        Finally
            host.Quit()
        End Try
    End Sub

    ' The default design (rectangle 40 x 30 mm with a 30 x 20 mm cut-out, 1 m long, 1000 N, end
    ' coefficient 0.7, material yield 222 MPa, E 206000 MPa) gives the values of the formulas.
    <Fact>
    Public Sub DefaultDesignGivesTheValuesOfTheFormulasAndCreatesThePart()
        Dim asm As Object = Nothing
        Dim area, slenderness, stress, euler As Double
        Dim passed As Boolean
        WithColumnDialog(Sub(frm)
                             Dim c As Object = Column.frmColumns.ColumnsModel()
                             area = c.Sections.SectionArea
                             slenderness = c.SlendernessRatio
                             stress = c.PressureStress
                             euler = c.EulerCriticalStress
                             passed = frm.btnCreate.Enabled
                             frm.btnCreate.PerformClick()
                         End Sub, asm)
        Dim a As Double = 0.04 * 0.03 - 0.03 * 0.02                 ' 600 mm²
        Dim i As Double = (40 * 30 ^ 3 - 30 * 20 ^ 3) / 12           ' least inertia, mm^4
        Dim lambda As Double = 700 / Math.Sqrt(i / 600)               ' reduced length / radius of gyration
        Assert.Equal(a, area, 9)
        Assert.Equal(lambda, slenderness, 3)
        Assert.Equal(1000 / 600 * 10 ^ 6, stress, 0)
        Assert.Equal(Math.PI ^ 2 * 206000 / lambda ^ 2 * 10 ^ 6, euler, 0)
        Assert.True(passed)

        ' Create placed a part made from the template, with the dimensions in mm and the inputs.
        Assert.Equal(1, CInt(asm.Occurrences.Count))
        Dim partFile As String = asm.Occurrences.Item(1).OccurrenceFileName
        Dim text As String = File.ReadAllText(partFile)
        Assert.Contains("variable" & vbTab & "Width" & vbTab, text)
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim part As Object = host.Documents.Open(partFile)
            Assert.Equal(1.0, CDbl(part.Variables.Item("Section_Length").Value), 6)
            Assert.Equal(0.04, CDbl(part.Variables.Item("Width").Value), 6)
            Assert.Equal(0.02, CDbl(part.Variables.Item("Cut_Out_Height").Value), 6)
            Assert.StartsWith("SEERCO2#ER#3#ER#", CStr(part.Properties.Item("Custom").Item("SEER_Parameters").Value))
        Finally
            host.Quit()
        End Try
    End Sub

    ' An edit (the Update entry on a selected column occurrence) reopens the dialog with the inputs
    ' the part keeps, and Create rewrites that part with the new sizes.
    <Fact>
    Public Sub EditReopensTheSavedInputsAndUpdatesThePart()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SeerStructures_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim asm As Object = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Assembly1.asm"))
            Column.modStartUpStub.StdChoosen = 2
            Column.modIOVariables.EditFlag = False
            RunDialog(Sub(frm)
                          Column.frmColumns.ColumnsModel().MaximumAxialForce = 5000
                          Column.frmColumns.ColumnsModel().Sections.Width = 0.05
                          frm.btnCalculate.PerformClick()
                          frm.btnCreate.PerformClick()
                      End Sub)
            Dim partFile As String = asm.Occurrences.Item(1).OccurrenceFileName

            asm.SelectSet.Add(asm.Occurrences.Item(1))
            Column.modIOVariables.EditFlag = True
            Dim force, width As Double
            RunDialog(Sub(frm)
                          force = Column.frmColumns.ColumnsModel().MaximumAxialForce
                          width = Column.frmColumns.ColumnsModel().Sections.Width
                          Column.frmColumns.ColumnsModel().Sections.Height = 0.035
                          frm.btnCalculate.PerformClick()
                          frm.btnCreate.PerformClick()
                      End Sub)
            Assert.Equal(5000.0, force, 6)
            Assert.Equal(0.05, width, 6)
            Assert.Equal(1, CInt(asm.Occurrences.Count))
            Dim part As Object = host.Documents.Open(partFile)
            Assert.Equal(0.035, CDbl(part.Variables.Item("Height").Value), 6)
            Assert.Equal(0.05, CDbl(part.Variables.Item("Width").Value), 6)
        Finally
            host.Quit()
        End Try
    End Sub

    Private Shared Sub RunDialog(ByVal steps As Action(Of Column.frmColumns))
        Dim frm As New Column.frmColumns
        AddHandler frm.Shown, Sub()
                                  Try
                                      steps(frm)
                                  Finally
                                      If Not frm.IsDisposed Then frm.Close()
                                  End Try
                              End Sub
        Try
            frm.ShowDialog()
        Catch ex As ObjectDisposedException
        End Try
    End Sub

    ' A load the section cannot carry fails the check: the reasons are those of a safety factor
    ' below the one asked for, Create is off and the failure-reasons button on.
    <Fact>
    Public Sub OverloadedColumnFailsWithItsReasons()
        Dim asm As Object = Nothing
        Dim created, reasonsShown As Boolean
        Dim reasons As String = ""
        WithColumnDialog(Sub(frm)
                             Column.frmColumns.ColumnsModel().MaximumAxialForce = 1000000.0
                             frm.btnCalculate.PerformClick()
                             created = frm.btnCreate.Enabled
                             reasonsShown = frm.btnDisplayFailureReasons.Enabled
                             reasons = Column.modMapStrings.FailureReasonNumbers
                         End Sub, asm)
        Assert.False(created)
        Assert.True(reasonsShown)
        Assert.Equal("1##4##5##6", reasons)
        Assert.Equal(0, CInt(asm.Occurrences.Count))
    End Sub

End Class
