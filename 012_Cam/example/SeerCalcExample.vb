Option Strict Off
Option Explicit On

    ''' <summary>
    ''' Starts the CAD host stand-in with a new assembly as the active document and opens one SEER
    ''' calculator for a new design, as the add-in's command N does (1 shaft, 2 cam, 3 spur gear,
    ''' 4 bevel gear, 5 worm gear, 6 rack gear, 7 chain, 8 compression spring, 9 extension spring,
    ''' 10 timing belt, 11 V-belt, 12 beam, 13 column), for a standard (1 ANSI, 2 ISO, 3 DIN, 4 JIS; default 2). The
    ''' assembly is saved first (the calculators need a saved assembly) as Gears.asm in the folder
    ''' given with --dir (default /tmp/seer-calc).
    ''' With --press the named buttons of the dialog are clicked in turn once it shows (e.g.
    ''' Calculate,Tab2,Create: Tab2 shows the second tab page), two seconds apart, each after the
    ''' last one's work is done; the dialog then stays open
    ''' (closing it ends the program) unless Create closed it. With --edit the first part placed in
    ''' the assembly is then selected and the calculator opened again to edit it (as the add-in's
    ''' right-click Edit does), pressing the buttons given after --edit. At the end the host's
    ''' documents with their variables, occurrences (with their parts' variables) and relations are
    ''' printed.
    ''' </summary>
    Module SeerCalcExample

        Private Presses As New Queue(Of String)
        Private EditPresses As New List(Of String)
        Private Activated As Boolean

        Public Function Main(ByVal args() As String) As Integer
            If args.Length < 1 Then
                Console.WriteLine("usage: SeerCalcExample N [standard] [--press Button,Button...]   (N: 1 shaft, 2 cam, 3 spur, 4 bevel, 5 worm, 6 rack gear, 7 chain, 8 compression, 9 extension spring, 10 timing belt, 11 V-belt, 12 beam, 13 column)")
                Return 2
            End If
            Dim Command As Integer = CInt(args(0))
            Dim Standard As Short = 2
            Dim Folder As String = "/tmp/seer-calc"
            For i As Integer = 1 To args.Length - 1
                If args(i) = "--press" AndAlso i + 1 < args.Length Then
                    For Each b As String In args(i + 1).Split(","c)
                        Presses.Enqueue(b.Trim())
                    Next
                    i += 1
                ElseIf args(i) = "--edit" AndAlso i + 1 < args.Length Then
                    EditPresses.AddRange(args(i + 1).Split(","c))
                    i += 1
                ElseIf args(i) = "--dir" AndAlso i + 1 < args.Length Then
                    Folder = args(i + 1)
                    i += 1
                ElseIf IsNumeric(args(i)) Then
                    Standard = CShort(args(i))
                End If
            Next

            Dim Host As New SolidEdgeHost.Application()
            Try
                IO.Directory.CreateDirectory(Folder)
                Host.Documents.Add("SolidEdge.AssemblyDocument").SaveAs(IO.Path.Combine(Folder, "Gears.asm"))
                Dim Clock As New Timer() With {.Interval = 2000}
                AddHandler Clock.Tick, AddressOf PressNext
                Clock.Start()
                SEERCommon.SEERIOProperties.Standard = Standard
                Select Case Command
                    Case 1 : Call New Shaft.clsShaft().StartShaft(Standard)
                    Case 3 : Call New SpurGear.clsSpurGear().StartSpurGear(Standard)
                    Case 4 : Call New BevelGear.clsBevelGear().StartBevelGear(Standard)
                    Case 5 : Call New WormGear.clsWormGear().StartWormGear(Standard)
                    Case 6 : Call New RackGear.clsRackGear().StartRackGear(Standard)
                    Case 2 : Call New Cam.clsCams().StartCams(Standard)
                    Case 8 : Call New CompressionSpring.clsCompressionSpring32().StartCompressionSpring(Standard)
                    Case 9 : Call New ExtensionSpring.ClsExtensionSpring().StartExtensionSpring(Standard)
                    Case 12 : Call New Beam.clsBeams().StartBeams(Standard)
                    Case 7 : Call New Chain.clsChains().StartChains(Standard)
                    Case 10 : Call New SyncBelt.clsSyncBelt().StartSyncBelt(Standard)
                    Case 11 : Call New VBelt.clsVBelt().StartVBelt(Standard)
                    Case 13 : Call New Column.clsColumns().StartColumns(Standard)
                    Case Else
                        Console.WriteLine("no calculator for command " & Command)
                        Return 2
                End Select
                If EditPresses.Count > 0 Then
                    Dim Assembly As Object = Host.ActiveDocument
                    If Assembly.Occurrences.Count = 0 Then
                        Console.WriteLine("nothing was placed to edit")
                        Return 1
                    End If
                    Assembly.SelectSet.Add(Assembly.Occurrences.Item(1))
                    For Each b As String In EditPresses
                        Presses.Enqueue(b.Trim())
                    Next
                    Select Case Command
                        Case 3 : Call New SpurGear.clsSpurGear().UpdateSpurGear(Standard)
                        Case 4 : Call New BevelGear.clsBevelGear().UpdateBevelGear(Standard)
                        Case 5 : Call New WormGear.clsWormGear().UpdateWormGear(Standard)
                        Case 6 : Call New RackGear.clsRackGear().UpdateRackGear(Standard)
                        Case 7 : Call New Chain.clsChains().UpdateChains(Standard)
                        Case 10 : Call New SyncBelt.clsSyncBelt().UpdateSyncBelt(Standard)
                        Case 11 : Call New VBelt.clsVBelt().UpdateVBelt(Standard)
                    End Select
                End If
                For Each Doc As Object In Host.Documents
                    Console.WriteLine(Doc.Name & "  " & Doc.FullName)
                    For Each V As Object In Doc.Variables
                        Console.WriteLine("  " & V.Name & " = " & V.Formula)
                    Next
                    If TypeOf Doc Is SolidEdgeHost.AssemblyDocument Then
                        For Each O As Object In Doc.Occurrences
                            Console.WriteLine("  occurrence " & O.Name & "  " & O.OccurrenceFileName)
                            If O.OccurrenceDocument IsNot Nothing Then
                                For Each V As Object In O.OccurrenceDocument.Variables
                                    Console.WriteLine("    " & V.Name & " = " & V.Formula)
                                Next
                            End If
                        Next
                        For Each R As Object In Doc.Relations3d
                            Console.WriteLine("  relation " & R.Name & " " & R.Occurrence1 & " - " & R.Occurrence2 & "  ratio " & R.RatioValue1 & ":" & R.RatioValue2 & "  offset " & R.Offset & "  " & String.Join(",", CType(R.AttributeSets, IEnumerable(Of String))))
                        Next
                    End If
                Next
                Return 0
            Finally
                Host.Quit()
            End Try
        End Function

        ''' <summary>
        ''' Every two seconds: clicks the next named button of the last open dialog, or with TabN
        ''' shows its tab page N.
        ''' </summary>
        Private Sub PressNext(ByVal sender As Object, ByVal e As EventArgs)
            ' Without a window manager (a virtual display) no dialog is ever activated: raise its
            ' Activated as the first focus would (the shaft dialog builds its lists there).
            If Application.OpenForms.Count > 0 AndAlso Form.ActiveForm Is Nothing AndAlso Not Activated Then
                Activated = True
                GetType(Form).GetMethod("OnActivated", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(Application.OpenForms(Application.OpenForms.Count - 1), New Object() {EventArgs.Empty})
            End If
            If Presses.Count = 0 OrElse Application.OpenForms.Count = 0 Then Exit Sub
            Dim Dialog As Form = Application.OpenForms(Application.OpenForms.Count - 1)
            If Not Dialog.Visible Then Exit Sub
            Dim Name As String = Presses.Dequeue()
            Dim Tabs() As Control = Dialog.Controls.Find("TabControl1", True)
            If Name.StartsWith("Tab") AndAlso Tabs.Length > 0 Then
                CType(Tabs(0), TabControl).SelectedIndex = CInt(Name.Substring(3)) - 1
                Exit Sub
            End If
            Dim Found() As Control = Dialog.Controls.Find("btn" & Name, True)
            If Found.Length = 0 Then
                Console.WriteLine("no button " & Name & " on " & Dialog.Text)
            Else
                Console.WriteLine("press " & Name)
                Dialog.BeginInvoke(New MethodInvoker(AddressOf CType(Found(0), Button).PerformClick))
            End If
        End Sub

    End Module

