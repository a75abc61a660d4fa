Imports System.IO
Imports System.Reflection
Imports Xunit

Public Class DriveTests

    Private Shared ReadOnly Templates As String = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "SEER", "Templates")

    ' Opens a calculator's dialog for a new design (ISO) in a host with a saved assembly, presses
    ' Calculate once it is shown (unless pressCalculate is False), hands the dialog to the checks and
    ' closes it with Cancel; keep writes last inputs into the fresh store first.
    Friend Shared Sub WithDialog(ByVal frm As Form, ByVal checks As Action(Of Form), Optional ByVal keep As Action = Nothing, Optional ByVal pressCalculate As Boolean = True)
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SEERDrives_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
        If keep IsNot Nothing Then keep()
        Dim host As New SolidEdgeHost.Application()
        Try
            host.Documents.Add("SolidEdge.AssemblyDocument").SaveAs(Path.Combine(folder, "Assembly1.asm"))
            AddHandler frm.Shown, Sub()
                                      Try
                                          If pressCalculate Then CType(frm.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                                          checks(frm)
                                      Finally
                                          If Not frm.IsDisposed Then CType(frm.Controls.Find("btnCancel", True)(0), Button).PerformClick()
                                      End Try
                                  End Sub
            Try
                frm.ShowDialog()
            Catch ex As ObjectDisposedException
                ' The dialogs dispose themselves (or their database connection) while they close.
            End Try
            ' The messages the closed dialog left are handled here, or they end the next dialog's loop.
            Application.DoEvents()
        Finally
            host.Quit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    Friend Shared Function Field(ByVal frm As Object, ByVal name As String) As Object
        Return frm.GetType().GetField(name, BindingFlags.Instance Or BindingFlags.NonPublic Or BindingFlags.Public).GetValue(frm)
    End Function

    ' Chain, default design (16A, 25 teeth, 1000 rev/min, transmission ratio 2): the first sprocket's
    ' pitch circle diameter is p / sin(180 deg / z1), the second sprocket has twice its teeth; the
    ' corrected power is the 16A rating in hp at 1000 rev/min (linear between 43.8462 at 900 and
    ' 33.8694 at 1200) times the tooth factor (25 / 19)^1.08 and 0.746 kW/hp.
    <Fact>
    Public Sub ChainDefaultDesignGivesThePitchCircleOfEachSprocket()
        Chain.modIOVariables.StdChoosen = 2
        Chain.modIOVariables.EditFlag = False
        Dim pitch, teeth1, teeth2, pcd1, pcd2, corrected As Double
        WithDialog(New Chain.frmChains(), Sub(frm)
                                              Dim chains As Object = Field(frm, "Chains")
                                              corrected = chains.CorrectedPower
                                              pitch = chains.ChainPitchResult
                                              teeth1 = chains.Item(0).SprocketTeethResult
                                              teeth2 = chains.Item(1).SprocketTeethResult
                                              pcd1 = chains.Item(0).SprocketPCDResult
                                              pcd2 = chains.Item(1).SprocketPCDResult
                                          End Sub)
        Assert.True(pitch > 0 AndAlso teeth1 > 0 AndAlso teeth2 > 0)
        Assert.Equal(pitch / Math.Sin(Math.PI / teeth1), pcd1, 4)
        Assert.Equal(2 * teeth1, teeth2)
        Assert.Equal((43.8462 + (33.8694 - 43.8462) * 100 / 300) * (25 / 19) ^ 1.08 * 0.746, corrected / 1000, 2)
    End Sub

    ' Timing belt, default design (L belt, 9.525 mm pitch, 10 teeth, ratio 1): both pulleys get
    ' 10 teeth, pitch diameter z p / pi, outside
    ' diameter the pitch diameter less the pitch line differential 2a = 0.762 mm of the L series.
    <Fact>
    Public Sub SyncBeltDefaultDesignGivesPitchAndOutsideDiameters()
        SyncBelt.modIOVariables.StdChoosen = 2
        SyncBelt.modIOVariables.EditFlag = False
        Dim teeth(1), pd(1), od(1) As Double
        WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                                   Dim belt As Object = Field(frm, "SyncBelt")
                                                   For i As Integer = 0 To 1
                                                       teeth(i) = If(i = 0, belt.Item(i).NumberOfTeeth, belt.Item(i).NumberOfTeethResult)
                                                       pd(i) = belt.Item(i).PitchDiameterResult
                                                       od(i) = belt.Item(i).OutsideDiameterResult
                                                   Next
                                               End Sub)
        Assert.Equal(teeth(0), teeth(1))
        For i As Integer = 0 To 1
            Assert.True(teeth(i) > 0)
            Assert.Equal(teeth(i) * 9.525 / Math.PI, pd(i) * 1000, 1)
            Assert.Equal(pd(i) * 1000 - 0.762, od(i) * 1000, 1)
        Next
    End Sub

    ' Timing belt XXH 200 kept from the last design (18 and 36 teeth): the groove's root radii are
    ' 3.96 mm inside and 3.18 mm outside, the belt tooth's fillets 2.29 mm at the root and 1.52 mm at
    ' the top, as in SyncBelt.sql.
    <Fact>
    Public Sub SyncBeltXxhDesignGivesEachRootAndTopRadiusItsOwnValue()
        SyncBelt.modIOVariables.StdChoosen = 2
        SyncBelt.modIOVariables.EditFlag = False
        Dim inside, outside, root, top As Double
        WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                                   Dim belt As Object = Field(frm, "SyncBelt")
                                                   inside = belt.MaxInsideRootFilletRadiusResult * 1000
                                                   outside = belt.MaxOutsideRootFilletRadiusResult * 1000
                                                   root = belt.ToothRootFilletRadiusResult * 1000
                                                   top = belt.ToothTopFilletRadiusResult * 1000
                                               End Sub,
                   Sub() Call New SEERCommon.SEERIOProperties().Save_LastCommand("SEERSB2#ER#20#ER#2#ER#1#ER#1000#ER#0.6#ER#104.72#ER#0.92#ER#0.1778#ER#1#ER#700#ER#18#ER#36#ER#30#ER#0.01#ER#0.02#ER#0.03#ER#0.5#ER#0.3#ER#0.25#ER#2#ER#2#ER#0#ER#0#ER#0#ER#1" & String.Concat(Enumerable.Repeat("#ER#", 13)) & "#ER#0", 9))
        Assert.Equal(3.96, inside, 6)
        Assert.Equal(3.18, outside, 6)
        Assert.Equal(2.29, root, 6)
        Assert.Equal(1.52, top, 6)
    End Sub

    ' A timing belt designed by its belt pitch length hides the belt length results; the default
    ' design opened after it (centre distance and transmission ratio) shows them again: calculated
    ' pitch length, belt teeth and standard length designation.
    <Fact>
    Public Sub SyncBeltDesignByCentreDistanceAfterOneByBeltLengthShowsTheBeltLengthResults()
        SyncBelt.modIOVariables.StdChoosen = 2
        SyncBelt.modIOVariables.EditFlag = False
        WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                               End Sub,
                   Sub() Call New SEERCommon.SEERIOProperties().Save_LastCommand("SEERSB2#ER#11#ER#2#ER#1#ER#1000#ER#0.6#ER#104.72#ER#0.92#ER#0.3149#ER#1#ER#124#ER#10#ER#20#ER#30#ER#0.01#ER#0.02#ER#0.03#ER#0.2#ER#0.3#ER#0.25#ER#1#ER#2#ER#1#ER#1#ER#0#ER#1" & String.Concat(Enumerable.Repeat("#ER#", 13)) & "#ER#0", 9))
        Dim shown As New List(Of String)
        Dim expected As New List(Of String)
        WithDialog(New SyncBelt.frmSyncBelt(), Sub(frm)
                                                   For Each row As DataGridViewRow In CType(frm.Controls.Find("SELGeneralResults", True)(0).Controls(0), DataGridView).Rows
                                                       shown.Add(CStr(row.Cells(0).Value))
                                                   Next
                                                   For Each name As String In {"SELGeneralResults_row3", "SELGeneralResults_row6", "SELGeneralResults_row7"}
                                                       expected.Add(CStr(Field(frm, name)))
                                                   Next
                                               End Sub)
        For Each text As String In expected
            Assert.Contains(text, shown)
        Next
    End Sub

    ' V-belt, default design (section Z, datum diameter 125 mm, ratio 1): the second pulley takes
    ' the same datum diameter, and the outside diameter is the datum diameter plus twice the height
    ' b = 2.0 mm of the Z groove above the datum line.
    <Fact>
    Public Sub VBeltDefaultDesignGivesDatumAndOutsideDiameters()
        VBelt.modIOVariables.StdChoosen = 2
        VBelt.modIOVariables.EditFlag = False
        Dim pd(1), od(1) As Double
        WithDialog(New VBelt.frmVBelt(), Sub(frm)
                                             Dim belt As Object = Field(frm, "VBelt")
                                             For i As Integer = 0 To 1
                                                 pd(i) = belt.Item(i).PitchDiameterResult
                                                 od(i) = belt.Item(i).OutsideDiameter
                                             Next
                                         End Sub)
        Assert.Equal(0.125, pd(1), 6)
        For i As Integer = 0 To 1
            Assert.Equal(pd(1) + 2 * 0.002, od(i), 6)
        Next
    End Sub

    ' Update of a timing belt and of a V-belt with no pulley selected: the part step stops at the
    ' empty selection and throws to Create's handler, which reports it.
    <Fact>
    Public Sub BeltUpdateWithNothingSelectedFails()
        SyncBelt.modIOVariables.StdChoosen = 2
        VBelt.modIOVariables.StdChoosen = 2
        ' A message box the part step may show is closed.
        Dim timer As New Timer() With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   For Each open As Form In Application.OpenForms.Cast(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                                       open.Close()
                                   Next
                               End Sub
        Dim update As Action(Of Form) = Sub(frm)
                                            SyncBelt.modIOVariables.EditFlag = True
                                            VBelt.modIOVariables.EditFlag = True
                                            timer.Start()
                                            Try
                                                Assert.Throws(Of TargetInvocationException)(Function() frm.GetType().GetMethod("CreatePart", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(frm, Nothing))
                                            Finally
                                                timer.Stop()
                                                SyncBelt.modIOVariables.EditFlag = False
                                                VBelt.modIOVariables.EditFlag = False
                                            End Try
                                        End Sub
        WithDialog(New SyncBelt.frmSyncBelt(), update)
        WithDialog(New VBelt.frmVBelt(), update)
        timer.Dispose()
    End Sub

    ' The last inputs kept when a chain was made in DIN are not handed to the chain opened in ISO
    ' (its load rejected them and the dialog closed): it opens with its default design and calculates.
    <Fact>
    Public Sub ChainInIsoOpensWithItsDefaultsBesideLastInputsKeptInDin()
        Chain.modIOVariables.StdChoosen = 2
        Chain.modIOVariables.EditFlag = False
        Dim pitch As Double
        Try
            WithDialog(New Chain.frmChains(), Sub(frm) pitch = Field(frm, "Chains").ChainPitchResult,
                       Sub()
                           SEERCommon.SEERIOProperties.Standard = 3
                           Call New SEERCommon.SEERIOProperties().Save_LastCommand("SEERCH3#ER#3#ER#1000#ER#2#ER#1#ER#104.72#ER#9.54#ER#100#ER#1#ER#1", 6)
                           SEERCommon.SEERIOProperties.Standard = 2
                       End Sub)
        Finally
            SEERCommon.SEERIOProperties.Standard = 0
        End Try
        Assert.True(pitch > 0)
    End Sub

    ' V-belt in DIN (default section P8) and JIS (default section A): the engine reads these
    ' standards' sections under their own names, so the DIN design computes its ratio (NaN before)
    ' with the P8 groove (outside diameter 125 + 2 x 2.0 mm) and the JIS design interpolates the length
    ' correction of section A (0.85 at 790 mm, 0.87 at 890 mm) at its belt length of 792.5 mm.
    <Fact>
    Public Sub VBeltDefaultDesignsOfDinAndJisUseTheSectionsOfTheirStandard()
        Dim od, ratio, factor As Double
        VBelt.modIOVariables.EditFlag = False
        VBelt.modIOVariables.StdChoosen = 3
        WithDialog(New VBelt.frmVBelt(), Sub(frm)
                                             od = Field(frm, "VBelt").Item(0).OutsideDiameter
                                             ratio = Field(frm, "VBelt").TransmissionRatioResult_1_2
                                         End Sub)
        VBelt.modIOVariables.StdChoosen = 4
        WithDialog(New VBelt.frmVBelt(), Sub(frm) factor = Field(frm, "VBelt").BeltLengthCorrectionFactor)
        VBelt.modIOVariables.StdChoosen = 2
        Assert.Equal(0.129, od, 6)
        Assert.Equal(1.0, ratio, 6)
        Assert.Equal(0.8505, factor, 4)
    End Sub

    ' Chain, default design: the centre distance is below the least one of the two sprockets, so
    ' the check fails with the engine's reason 1, whose text the dialog reads from its string table.
    <Fact>
    Public Sub ChainDefaultDesignFailsForTheCentreDistanceWithItsReason()
        Chain.modIOVariables.StdChoosen = 2
        Chain.modIOVariables.EditFlag = False
        Dim numbers, reason, check As String
        WithDialog(New Chain.frmChains(), Sub(frm)
                                              numbers = CStr(Field(frm, "FailureReasonNumbers"))
                                              reason = CType(Field(frm, "ArrayFailReasons"), String())(1)
                                              check = frm.Controls.Find("txtStrengthCheck", True)(0).Text
                                          End Sub)
        Assert.Equal("1##", numbers)
        Assert.Equal("Failed", check)
        Assert.Equal("The center distance is smaller than the least center distance of the sprockets.", reason)
    End Sub

    ' The sprocket builder writes the dimensions into the part made from the template and adds the
    ' tooth gap, its pattern and the bore (no strand cut for one strand); the relations it places between two
    ' sprockets are those the edit routine finds and changes.
    <Fact>
    Public Sub ChainModelBuildsTheSprocketAndPlacesRelationsTheEditFinds()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SEERDrives_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim files(1) As String
            For n As Integer = 0 To 1
                Dim part As Object = host.Documents.Add("SolidEdge.PartDocument", Path.Combine(Templates, "SEER_ChainSprocket.par"))
                Dim dims(2) As SEERModel.clsChainsModel.dim_array
                dims(0).dim_name = "OD" : dims(0).dim_value = 110
                dims(1).dim_name = "PD" : dims(1).dim_value = 101.34
                dims(2).dim_name = "GW" : dims(2).dim_value = 7.2
                Dim names As New SEERModel.clsChainsModel.SystemNames
                Dim ret As Object = New SEERModel.clsChainsModel().RSE_ChainsModel(dims, 25, 110, 101.34, 7.92, 0.1, 0.02, 120, 7.2, 7.2, 12.7, 0.0004, 1, names, CShort(n + 1))
                Assert.Equal(0, CInt(ret))
                Assert.Equal(0.10134, CDbl(part.Variables.Item("PD").Value), 6)
                Assert.Equal(0.02, CDbl(part.Variables.Item("HD").Value), 6)
                Assert.Equal(25.0, CDbl(part.Variables.Item("NoOfTeeth").Value), 6)
                Dim kinds As New List(Of String)
                For Each f As Object In part.Models.Item(1).List
                    If f.SystemName = names.ToothFeatureName OrElse f.SystemName = names.ToothPatternName OrElse
                       f.SystemName = names.HoleFeatureName OrElse f.SystemName = names.CutFeatureName1 OrElse f.SystemName = names.CutFeatureName2 Then kinds.Add(f.Name)
                Next
                Assert.Equal({"Tooth", "ToothPattern", "Hole"}, kinds.ToArray())
                files(n) = Path.Combine(folder, "Sprocket" & (n + 1) & ".par")
                part.SaveAs(files(n))
                part.Close(False)
            Next
            Dim asm As Object = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Drive.asm"))
            asm.Occurrences.AddWithTransform(files(0), 0, 0, 0, 0, 0, 0)
            asm.Occurrences.AddWithTransform(files(1), 0, 0, 0, 0, 0, 0)
            Dim model As New SEERModel.clsChainsModel()
            Assert.Equal(0, CInt(model.RSE_PlaceAssemblyRelationships_2Sprockets(files, 20, 40, 0.3)))
            Assert.Equal(0, CInt(model.RSE_EditAssemblyRelationships_2Sprockets(files, 20, 50, 0.35)))
            Dim gear As Object = Nothing, axial As Object = Nothing
            For Each r As Object In asm.Relations3d
                If r.IsAttributeSetPresent("SEERAsmRel_Gear") Then gear = r
                If r.IsAttributeSetPresent("SEERAsmRel_Axial") Then axial = r
            Next
            Assert.Equal(2.5, CDbl(gear.RatioValue1), 9)
            Assert.Equal(0.35, CDbl(axial.Offset), 9)
        Finally
            host.Quit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' The timing-belt and V-belt pulley builders write their sizes and add the groove with its
    ' pattern; the V-belt groove pattern is suppressed for a single belt.
    <Fact>
    Public Sub BeltModelsSetThePulleyVariablesAndGrooves()
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim sync As Object = host.Documents.Add("SolidEdge.PartDocument", Path.Combine(Templates, "SEER_SyncBeltsPulley.par"))
            Dim sdims(4) As SEERModel.clsSyncBeltsModel.dim_array
            sdims(1).dim_name = "OD" : sdims(1).dim_value = 59.87
            sdims(4).dim_name = "PD" : sdims(4).dim_value = 60.63
            Dim snames As New SEERModel.clsSyncBeltsModel.SystemNames
            Assert.Equal(0, CInt(New SEERModel.clsSyncBeltsModel().RSE_SyncBeltsModel(sdims, 20, 60.63, 59.87, 0.00267, 0.00305, 40, 25.4, snames)))
            Assert.Equal(0.05987, CDbl(sync.Variables.Item("OD").Value), 6)
            Assert.Equal(0.00267, CDbl(sync.Variables.Item("GD").Value), 6)
            Assert.Equal(20.0, CDbl(sync.Variables.Item("NoOfTeeth").Value), 6)
            Assert.False(String.IsNullOrEmpty(snames.ToothFeatureName))

            Dim vb As Object = host.Documents.Add("SolidEdge.PartDocument", Path.Combine(Templates, "CALROTOR_VBeltsPulley.par"))
            Dim vdims(4) As SEERModel.clsVBeltsModel.dim_array
            vdims(4).dim_name = "PD" : vdims(4).dim_value = 125
            Dim vnames As New SEERModel.clsVBeltsModel.SystemNames
            Assert.Equal(0, CInt(New SEERModel.clsVBeltsModel().RSE_VBeltsPulleyModel(vdims, 129, 8, 10, 7, 1, 38, 12, 16, 125, vnames)))
            Assert.Equal(0.125, CDbl(vb.Variables.Item("PD").Value), 6)
            Assert.Equal(1.0, CDbl(vb.Variables.Item("NoOfGrooves").Value), 6)
            Dim patternSuppressed As Boolean = False
            For Each f As Object In vb.Models.Item(1).List
                If f.SystemName = vnames.GroovePatternName Then patternSuppressed = f.Suppress
            Next
            Assert.True(patternSuppressed)
        Finally
            host.Quit()
        End Try
    End Sub

    ' Three sprockets: the relations placed between them (gear 1-2 and 1-3, axial 1-2, 1-3 and 2-3)
    ' are those the three-sprocket edit routine finds and changes.
    <Fact>
    Public Sub ChainThreeSprocketRelationsAreThoseTheEditFinds()
        Dim folder As String = Path.Combine(Path.GetTempPath(), "SEERDrives_" & Guid.NewGuid().ToString("N"))
        Directory.CreateDirectory(folder)
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim files(2) As String
            For n As Integer = 0 To 2
                Dim part As Object = host.Documents.Add("SolidEdge.PartDocument", Path.Combine(Templates, "SEER_ChainSprocket.par"))
                files(n) = Path.Combine(folder, "Sprocket" & (n + 1) & ".par")
                part.SaveAs(files(n))
                part.Close(False)
            Next
            Dim asm As Object = host.Documents.Add("SolidEdge.AssemblyDocument")
            asm.SaveAs(Path.Combine(folder, "Drive.asm"))
            For n As Integer = 0 To 2
                asm.Occurrences.AddWithTransform(files(n), 0, 0, 0, 0, 0, 0)
            Next
            Dim model As New SEERModel.clsChainsModel()
            Assert.Equal(0, CInt(model.RSE_PlaceAssemblyRelationships_3Sprockets(files, 20, 40, 30, 0.3, 0.25, 0.2)))
            Assert.Equal(0, CInt(model.RSE_EditAssemblyRelationships_3Sprockets(files, 20, 50, 60, 0.35, 0.4, 0.45)))
            Dim found As New Dictionary(Of String, Double)
            For Each r As Object In asm.Relations3d
                For Each tag As String In {"SEERAsmRel_Gear12", "SEERAsmRel_Gear13"}
                    If r.IsAttributeSetPresent(tag) Then found(tag) = CDbl(r.RatioValue2) / CDbl(r.RatioValue1)
                Next
                For Each tag As String In {"SEERAsmRel_Axial12", "SEERAsmRel_Axial13", "SEERAsmRel_Axial23"}
                    If r.IsAttributeSetPresent(tag) Then found(tag) = CDbl(r.Offset)
                Next
            Next
            Assert.Equal(5, found.Count)
            Assert.Equal(2.5, found("SEERAsmRel_Gear12"), 9)
            Assert.Equal(3.0, found("SEERAsmRel_Gear13"), 9)
            Assert.Equal(0.35, found("SEERAsmRel_Axial12"), 9)
            Assert.Equal(0.4, found("SEERAsmRel_Axial13"), 9)
            Assert.Equal(0.45, found("SEERAsmRel_Axial23"), 9)
        Finally
            host.Quit()
            Directory.Delete(folder, True)
        End Try
    End Sub

    ' A pulley that is not placed in the assembly: placing the relations fails (1) and adds none.
    <Fact>
    Public Sub PlacingRelationsForWheelsNotInTheAssemblyFails()
        Dim host As New SolidEdgeHost.Application()
        Try
            Dim asm As Object = host.Documents.Add("SolidEdge.AssemblyDocument")
            Assert.True(New SEERModel.clsVBeltsModel().RSE_PlaceAssemblyRelationships_2Pulleys({"/nowhere/Pulley1.par", "/nowhere/Pulley2.par"}, 100, 200, 0.4))
            Assert.Equal(1, CInt(New SEERModel.clsSyncBeltsModel().RSE_PlaceAssemblyRelationships_2Pulleys({"/nowhere/P1.par", "/nowhere/P2.par"}, 10, 20, 0.2)))
            Assert.Equal(0, CInt(asm.Relations3d.Count))
        Finally
            host.Quit()
        End Try
    End Sub

    ' The timing belt and the V-belt as the add-in starts them (StartX, ISO): Calculate, then Create
    ' in the dialog. Create closes the dialog, which disposes itself while closing; Start returns
    ' (a dialog whose modal loop does not end keeps it from returning) and the assembly holds both
    ' pulleys with their gear and axial relations.
    <Fact>
    Public Sub BeltCreateReturnsWithBothPulleysAndTheirRelationsPlaced()
        For Each start As Action In New Action() {Sub() Call New SyncBelt.clsSyncBelt().StartSyncBelt(2S),
                                                  Sub() Call New VBelt.clsVBelt().StartVBelt(2S)}
            Dim folder As String = Path.Combine(Path.GetTempPath(), "SEERDrives_" & Guid.NewGuid().ToString("N"))
            Directory.CreateDirectory(folder)
            SEERCommon.SEERIOProperties.StoreFile = Path.Combine(folder, "LastCommands.txt")
            Dim host As New SolidEdgeHost.Application()
            Dim timer As New Timer() With {.Interval = 300}
            Try
                Dim asm As Object = host.Documents.Add("SolidEdge.AssemblyDocument")
                asm.SaveAs(Path.Combine(folder, "Drive.asm"))
                Dim tick As Integer = 0
                AddHandler timer.Tick, Sub()
                                           Dim open As List(Of Form) = Application.OpenForms.Cast(Of Form)().Where(Function(f) f.Visible).ToList()
                                           If open.Count = 0 Then Exit Sub
                                           Dim dialog As Form = open(open.Count - 1)
                                           tick += 1
                                           If tick = 2 Then CType(dialog.Controls.Find("btnCalculate", True)(0), Button).PerformClick()
                                           If tick = 3 Then dialog.BeginInvoke(New MethodInvoker(AddressOf CType(dialog.Controls.Find("btnCreate", True)(0), Button).PerformClick))
                                       End Sub
                timer.Start()
                ' Messages left by the dialogs of the tests before (closed with Cancel) run first, or
                ' they end this dialog's modal loop at once.
                Application.DoEvents()
                start()
                Assert.Equal(2, CInt(asm.Occurrences.Count))
                Dim kinds As New List(Of String)
                For Each r As Object In asm.Relations3d
                    If r.IsAttributeSetPresent("SEERAsmRel_Gear") Then kinds.Add("Gear")
                    If r.IsAttributeSetPresent("SEERAsmRel_Axial") Then kinds.Add("Axial")
                Next
                Assert.Equal({"Gear", "Axial"}, kinds.ToArray())
            Finally
                timer.Dispose()
                host.Quit()
                Directory.Delete(folder, True)
            End Try
        Next
    End Sub

End Class
