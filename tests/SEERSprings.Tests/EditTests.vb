Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' (One host runs at a time: the test classes that start one share a collection.)
' The extension spring and the cam as the add-in starts them (StartX for a new design, UpdateX on
' the selected occurrence of a part they made), clicking Calculate and Create in the dialog and
' Create in the extension spring's view dialog.
<Collection("The running host")>
Public Class EditTests
    Implements IDisposable

    ''' <summary>
    ''' Each test gets its own host, started when the class is built and quit first in Dispose,
    ''' before the store file is put back and the folder is deleted.
    ''' </summary>
    Private ReadOnly mHost As New SolidEdgeHost.Application()
    ''' <summary>
    ''' A uniquely named temp folder per test holds the saved assembly and the last-inputs file, and
    ''' Dispose deletes it with everything in it.
    ''' </summary>
    Private ReadOnly mFolder As String = Path.Combine(Path.GetTempPath(), "SEERSprings.Tests." & Guid.NewGuid().ToString("N"))
    ''' <summary>
    ''' The store file in effect before the test, captured here so Dispose can restore it after the
    ''' constructor redirects it.
    ''' </summary>
    Private ReadOnly mLastCommands As String = SEERCommon.SEERIOProperties.StoreFile
    Private ReadOnly mAsm As Object

    Public Sub New()
        Directory.CreateDirectory(mFolder)
        ' Inputs the calculators remember go to a file in the test's folder, so the test neither
        ' reads nor overwrites the store file in use outside it.
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(mFolder, "LastCommands.txt")
        ' The saved assembly is kept as mAsm: the tests count, open and select the occurrence that
        ' Create places in it.
        mAsm = mHost.Documents.Add("SolidEdge.AssemblyDocument")
        mAsm.SaveAs(Path.Combine(mFolder, "Springs.asm"))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
        SEERCommon.SEERIOProperties.StoreFile = mLastCommands
        Directory.Delete(mFolder, True)
    End Sub

    ''' <summary>
    ''' Runs Start (which shows the dialog modally) while a timer works the open dialogs: Before on
    ''' the calculator's dialog once it has settled, then Calculate, then Create, and Create in any
    ''' view dialog that Create opens. (A dialog whose modal loop does not end keeps Start from
    ''' returning.)
    ''' </summary>
    Private Shared Sub Drive(ByVal Start As Action, ByVal Before As Action(Of Form))
        ' lStep counts only ticks that find a visible dialog other than the view dialog. Tick 1 is
        ' left to let the dialog settle, so at 300 ms Before runs about 600 ms in, Calculate on
        ' tick 3 and Create on tick 4, and later ticks do nothing.
        Dim lStep As Integer = 0
        Dim lTimer As New Timer() With {.Interval = 300}
        AddHandler lTimer.Tick, Sub()
                                    ' The last visible form in OpenForms is taken as the topmost
                                    ' one, the dialog currently in front.
                                    Dim lForms As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                    If lForms.Count = 0 Then Exit Sub
                                    Dim lTop As Form = lForms(lForms.Count - 1)
                                    ' While the view dialog is showing, each tick presses its
                                    ' Generate and returns without advancing lStep.
                                    If lTop.GetType().Name = "frmCreateModel" Then
                                        ' The click is posted, so this tick handler returns before
                                        ' the click's handler runs.
                                        lTop.BeginInvoke(New MethodInvoker(AddressOf CType(lTop.Controls.Find("btnGenerate", True)(0), Button).PerformClick))
                                        Exit Sub
                                    End If
                                    lStep += 1
                                    Select Case lStep
                                        Case 2 : Before(lTop)
                                        ' Calculate is clicked directly and completes inside this
                                        ' tick.
                                        Case 3 : CType(lTop.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                                        ' Create is posted rather than clicked here, because it
                                        ' may open the view dialog modally and would then keep
                                        ' this tick handler from returning.
                                        Case 4 : lTop.BeginInvoke(New MethodInvoker(AddressOf CType(lTop.Controls.Find("btnCreate", True)(0), Button).PerformClick))
                                    End Select
                                End Sub
        lTimer.Start()
        Try
            ' Start blocks in the dialog's modal loop, and the timer's ticks run on that same
            ' message loop. The Finally disposes the timer even if Start throws.
            Start()
        Finally
            lTimer.Dispose()
        End Try
    End Sub

    Private Function PartOfTheOccurrence() As Object
        ' Fails unless Create left exactly one occurrence, then opens the part file that
        ' occurrence refers to.
        Assert.Equal(1, CInt(mAsm.Occurrences.Count))
        Return mHost.Documents.Open(CStr(mAsm.Occurrences.Item(1).OccurrenceFileName))
    End Function

    <Fact>
    Public Sub AnExtensionSpringIsPlacedByCreateAndItsEditReopensWithItsInputsAndUpdatesThePart()
        Drive(Sub() Call New ExtensionSpring.ClsExtensionSpring().StartExtensionSpring(1S),
              Sub(f) CType(f, ExtensionSpring.frmExtensionSpring).ExtensionSpring.OutsideDiameter = 0.032)
        Dim lPart As Object = PartOfTheOccurrence()
        Assert.StartsWith("SEERES1#ER#", CStr(lPart.Properties.Item("Custom").Item("SEER_Parameters").Value))
        Dim lFirstD1 As Double = CDbl(lPart.Variables.Item("D1").Value)
        Assert.Equal(0.032, lFirstD1, 9)
        ' Closed without saving before the edit, which changes the same file; it is opened again
        ' at the end to read the new value.
        lPart.Close(False)

        ' The update works on the selected occurrence, so the test selects it before starting.
        mAsm.SelectSet.Add(mAsm.Occurrences.Item(1))
        Dim lReopened As Double
        Dim lStrength As Double
        ' Before records what the reopened dialog shows and then changes OD to 0.036 m.
        Drive(Sub() Call New ExtensionSpring.ClsExtensionSpring().UpdateExtensionSpring(1S),
              Sub(f)
                  Dim lSpring As Object = CType(f, ExtensionSpring.frmExtensionSpring).ExtensionSpring
                  lReopened = lSpring.OutsideDiameter
                  lStrength = lSpring.MaterialTorsionalStress
                  lSpring.OutsideDiameter = 0.036
              End Sub)

        ' The reopened dialog must show the 0.032 m from the first Create, not a default.
        Assert.Equal(0.032, lReopened, 9)
        ' The saved allowable stress is no material strength: the material keeps its own.
        Assert.Equal(1100.0, lStrength, 9)
        lPart = PartOfTheOccurrence()
        ' After Create in edit mode, the same part file carries the new D1 of 0.036 m.
        Assert.Equal(0.036, CDbl(lPart.Variables.Item("D1").Value), 9)
    End Sub

    <Fact>
    Public Sub AnEditedCamReopensWithItsInputsAndUpdatesItsPart()
        ' The cam follows the same pattern: the shaft diameter of 0.03 m is checked in the part
        ' variable SD, then edited to 0.035 m.
        Drive(Sub() Call New Cam.clsCams().StartCams(1S),
              Sub(f) CType(f, Cam.frmCams32).Cam.ShaftDiameter = 0.03)
        Dim lPart As Object = PartOfTheOccurrence()
        Assert.StartsWith("SEERCM1", CStr(lPart.Properties.Item("Custom").Item("SEER_Parameters").Value))
        Assert.Equal(0.03, CDbl(lPart.Variables.Item("SD").Value), 9)
        lPart.Close(False)

        mAsm.SelectSet.Add(mAsm.Occurrences.Item(1))
        Dim lReopened As Double
        Drive(Sub() Call New Cam.clsCams().UpdateCams(1S),
              Sub(f)
                  Dim lCam As Cam.SEERCam = CType(f, Cam.frmCams32).Cam
                  lReopened = lCam.ShaftDiameter
                  lCam.ShaftDiameter = 0.035
              End Sub)

        Assert.Equal(0.03, lReopened, 9)
        lPart = PartOfTheOccurrence()
        Assert.Equal(0.035, CDbl(lPart.Variables.Item("SD").Value), 9)
    End Sub
    <Fact>
    Public Sub TheHookTypeRowOpensTheHookDialogWithTheCurrentHookAndTakesTheChosenOne()
        ' A click on the value of the hook type row opens the dialog with the captions it loaded.
        ExtensionSpring.modIOVariables.stdChoosen = 1
        ExtensionSpring.modIOVariables.EditFlag = False
        Dim lSpring As New ExtensionSpring.frmExtensionSpring()
        lSpring.Show()
        Application.DoEvents()
        ' Hook 3 is set before the click, so the hook dialog is expected to open with index 3
        ' selected.
        lSpring.ExtensionSpring.HookType = 3
        Dim lPreselected As Integer = -1
        Dim lImages As Integer = 0
        ' The click below opens the hook dialog modally and blocks, so this timer works the dialog
        ' while it is open.
        Dim lTimer As New Timer() With {.Interval = 50}
        AddHandler lTimer.Tick, Sub()
                                    For Each lHooks As ExtensionSpring.frmExtensionSelectHookForm In Application.OpenForms.OfType(Of ExtensionSpring.frmExtensionSelectHookForm)().ToList()
                                        ' The timer is stopped first, so no later tick handles the
                                        ' same dialog again while its modal loop is still running.
                                        lTimer.Stop()
                                        ' A click on hook 4 selects it alone.
                                        lPreselected = lHooks.ListView1.SelectedIndices(0)
                                        lImages = lHooks.ListView1.LargeImageList.Images.Count
                                        lHooks.ListView1.SelectedItems.Clear()
                                        lHooks.ListView1.Items(4).Selected = True
                                        CType(lHooks.Controls.Find("btnOk", True)(0), Button).PerformClick()
                                    Next
                                End Sub
        lTimer.Start()
        Dim lGrid As DataGridView = CType(lSpring.Controls.Find("SELGeneralParameters", True)(0).Controls(0), DataGridView)
        Dim lRow As DataGridViewRow = lGrid.Rows.Cast(Of DataGridViewRow)().First(Function(r) CStr(r.Cells(0).Value) = "Hook type")
        ' OnCellClick is protected, so it is invoked by reflection on column 1, the value cell of
        ' the hook row. It returns only after Ok closes the hook dialog.
        lGrid.GetType().GetMethod("OnCellClick", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(lGrid, {New DataGridViewCellEventArgs(1, lRow.Index)})
        lTimer.Dispose()

        Assert.Equal(3, lPreselected)
        Assert.Equal(6, lImages)
        Assert.Equal(4, CInt(lSpring.ExtensionSpring.HookType))
        ' The row's value is the caption that ArrayHookType holds at the chosen index, 4.
        Assert.Equal(CStr(ExtensionSpring.modFillCombo.ArrayHookType(4)), CStr(lRow.Cells(1).Value))
        lSpring.Dispose()
    End Sub
End Class
