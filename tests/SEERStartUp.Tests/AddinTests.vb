Imports System.IO
Imports System.Windows.Forms
Imports Xunit
Imports SEF = SolidEdge.Framework.Interop

''' <summary>The SEER add-in (008) loaded by the host stand-in: one host per test.</summary>
Public Class AddinTests
    Implements IDisposable

    ''' <summary>
    ''' A new host for each test, which Dispose quits.
    ''' </summary>
    Private ReadOnly mHost As New SolidEdgeHost.Application()

    Public Sub Dispose() Implements IDisposable.Dispose
        mHost.Quit()
        ' strStandardType is shared module state that the add-in changes, so it is cleared for the
        ' next test.
        Global.SEERStartUp.modResStrings.strStandardType = ""
    End Sub

    Private Function Connect(ByVal lAddin As Global.SEERStartUp.addin) As SolidEdgeHost.AddIn
        ' Connects the add-in through the host's AddIns and returns the AddIn whose Commands and
        ' RaiseCommand the tests use.
        Return DirectCast(mHost.AddIns, SolidEdgeHost.AddIns).Connect(lAddin)
    End Function

    ' Connecting registers the 13 calculators' commands, ids 1 to 13, under their names.
    <Fact>
    Public Sub ConnectingRegistersTheThirteenCommands()
        mHost.Documents.Add("SolidEdge.PartDocument")

        Dim lAddIn As SolidEdgeHost.AddIn = Connect(New Global.SEERStartUp.addin())

        ' Names are compared in order, so the registration order is part of the expectation.
        Assert.Equal(New String() {"Shaft_Designer", "Cam_Designer", "Spur_Gear_Designer", "Bevel_Gear_Designer",
                                   "Worm_Gear_Designer", "Rack_Gear_Designer", "Sprockets_Designer",
                                   "Compression_Spring_Designer", "Extension_Spring_Designer", "Synch_Pulley_Designer",
                                   "VBelt_Pulley_Designer", "Beams_Designer", "Columns_Pulley_Designer"},
                     lAddIn.Commands.Select(Function(c) c.Name).ToArray())
        ' Ids 1 to 13 in the same order, so the name at position i has id i + 1, for example
        ' Cam_Designer with 2.
        Assert.Equal(Enumerable.Range(1, 13).ToArray(), lAddIn.Commands.Select(Function(c) c.Id).ToArray())
    End Sub

    ' The right-click menu on one occurrence whose part carries SEER_Parameters "SEERSG1..." offers
    ' the spur gear command (3), which then takes the edit path of standard 1.
    <Fact>
    Public Sub BuildMenuOnASpurGearOccurrenceOffersItsEditCommand()
        Dim lFile As String = Path.Combine(Path.GetTempPath(), "seerstart-spurgear.par")
        Dim lPart As Object = mHost.Documents.Add("SolidEdge.PartDocument")
        ' The "SEERSG1" prefix marks the part as a spur gear of standard 1; the rest of the value
        ' is extra text.
        lPart.Properties("Custom").Add("SEER_Parameters", "SEERSG1 m2 z20")
        lPart.SaveAs(lFile)
        ' The part is saved and closed so the assembly can place it from its file.
        lPart.Close()
        Dim lAsm As Object = mHost.Documents.Add("SolidEdge.AssemblyDocument")
        Dim lOcc As Object = lAsm.Occurrences.AddByFilename(lFile)
        Dim lAddin As New Global.SEERStartUp.addin()
        Connect(lAddin)
        ' The occurrence is selected because BuildMenu reads the selection.
        lAsm.SelectSet.Add(lOcc)

        Dim lMenu As Array = Nothing
        Dim lIds As Array = Nothing
        ' BuildMenu fills lMenu and lIds through its by-reference arguments; both stay Nothing if
        ' nothing is offered.
        DirectCast(lAddin, SEF.ISEShortCutMenuEvents).BuildMenu(SolidEdgeHost.EnvironmentCatIds.Assembly,
            SEF.ShortCutMenuContextConstants.seShortCutForView, lOcc, lMenu, lIds)

        Assert.Equal(New Integer() {3}, lIds)
        Assert.Equal(1, lMenu.Length)
        ' BuildMenu also leaves the standard of the clicked part, "1", in strStandardType.
        Assert.Equal("1", Global.SEERStartUp.modResStrings.strStandardType)
        File.Delete(lFile)
    End Sub

    ' A right click in an assembly with nothing selected offers no menu.
    <Fact>
    Public Sub BuildMenuWithNothingSelectedOffersNothing()
        mHost.Documents.Add("SolidEdge.AssemblyDocument")
        Dim lAddin As New Global.SEERStartUp.addin()
        Connect(lAddin)

        Dim lMenu As Array = Nothing
        Dim lIds As Array = Nothing
        DirectCast(lAddin, SEF.ISEShortCutMenuEvents).BuildMenu(SolidEdgeHost.EnvironmentCatIds.Assembly,
            SEF.ShortCutMenuContextConstants.seShortCutForView, Nothing, lMenu, lIds)

        Assert.Null(lIds)
        Assert.Null(lMenu)
    End Sub

    ' A command on a read-only document shows the refusal and starts nothing; the host's start
    ' environment is put back and the next command is a new design again.
    <Fact>
    Public Sub ACommandOnAReadOnlyDocumentIsRefused()
        mHost.Documents.Add("SolidEdge.PartDocument")
        Dim lAddIn As SolidEdgeHost.AddIn = Connect(New Global.SEERStartUp.addin())
        ' The start environment is set to 1 so the test can check afterwards that the command put
        ' it back.
        mHost.SetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, 1)
        ' Asking for 3D files to open read-only makes the command meet a read-only document.
        mHost.SetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalOpenAsReadOnly3DFile, True)
        ' A preset "1" would mean an edit; the final assertion of "0" shows the refusal reset it.
        Global.SEERStartUp.modResStrings.strStandardType = "1"

        Dim lShown As New List(Of String)
        ' RaiseCommand blocks while a modal form shows, so the timer records and closes every
        ' modal form it finds.
        Dim lTimer As New Timer With {.Interval = 100}
        AddHandler lTimer.Tick,
            Sub()
                For Each lForm As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Modal).ToList()
                    lShown.Add(lForm.GetType().Name)
                    lForm.Close()
                Next
            End Sub
        lTimer.Start()
        lAddIn.RaiseCommand(3)
        lTimer.Dispose()

        ' Exactly one modal form, the refusal, and no calculator dialog.
        Assert.Equal(1, lShown.Count)
        Dim lStart As Object = Nothing
        mHost.GetGlobalParameter(SEF.ApplicationGlobalConstants.seApplicationGlobalStartEnvironmentSyncOrOrdered, lStart)
        Assert.Equal(1, CInt(lStart))
        Assert.Equal("0", Global.SEERStartUp.modResStrings.strStandardType)
    End Sub

End Class
