' Applies machine-wide settings for installed tools. It probes write access to the local-machine
' SOFTWARE key and loads tool pairs and flags from Settings when none were supplied. It then shows
' or hides Start-menu shortcuts by licensed product and writes the pairs to machine settings.
' RunSMAPAgent fixes the order: ReadAddtoolSets, ChangeLNK, then AdtoolInireg and WriteAddtool.
' WriteAddtool registers or unregisters a COM component and sets or removes a registry value from
' UseSmap. Most steps swallow their exceptions, so one failing shortcut, COM object or value does
' not stop the rest.
Imports System.IO
Imports AlleVia.Common
Imports BRIDAVEX.Base
Imports BRIDAVEX.Base.Licensing
Imports System.Windows.Forms

Public Class SMAPAgent
    ''' <summary>
    ''' A 1-based flat list of name/value pairs. If a caller presets it, ReadAddtoolSets is skipped
    ''' and UseSmap and HideAdminToolsInSTART keep their current values.
    ''' </summary>
    Public Property AddToolSettings As Collection
    ''' <summary>
    ''' Read by ChangePFSubstituteInRegistry to decide whether UseBRIDAVEX is set or removed.
    ''' </summary>
    Public Property UseSmap As Boolean
    ''' <summary>
    ''' Created on first use by ChangeLNK or ReadAddtoolSets and reused afterwards.
    ''' </summary>
    Friend LicClient As LicenseClient
    Public Sub RunSMAPAgent(ByVal Silent As Boolean)
        ' Silent mode asks nothing and exits quietly when the key cannot be opened for writing.
        ' Otherwise the user confirms first and gets a message on failure.
        If Silent Then
            Try
                ' Opening with write access is only a probe. The key is closed at once, and an
                ' exception ends the run before anything changes.
                Dim registrySoftware As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                If registrySoftware IsNot Nothing Then registrySoftware.Close()
            Catch ex As Exception
                Exit Sub
            End Try
        Else
            If MsgBox(Singleton(Of LRS).Instance("strWantAddTool", "#<strWantAddTool>"), vbYesNo, "SMAPAgent") = vbNo Then
                Exit Sub
            End If
            Try
                Dim registrySoftware As Microsoft.Win32.RegistryKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE", True)
                If registrySoftware IsNot Nothing Then registrySoftware.Close()
            Catch ex As Exception
                MsgBox(Singleton(Of LRS).Instance("strAdminOnly", "#<strAdminOnly>"), vbExclamation + vbOKOnly, "SMAPAgent")
                Exit Sub
            End Try
        End If
        ' Settings are loaded only when no pairs were supplied, whether the collection is Nothing
        ' or empty.
        If AddToolSettings Is Nothing Then
            ReadAddtoolSets()
        ElseIf AddToolSettings.Count = 0 Then
            ReadAddtoolSets()
        End If
        ' ChangeLNK reads HideAdminToolsInSTART, which ReadAddtoolSets sets above, so
        ' moving this call changes which value it sees.
        ChangeLNK()
        ' With no pairs, shortcut visibility has still been applied, but no COM registration or
        ' machine setting is written.
        If AddToolSettings Is Nothing OrElse AddToolSettings.Count = 0 Then
        Else
            AdtoolInireg()
            WriteAddtool()
        End If

    End Sub
    Public Sub ChangeLNK()


        If LicClient Is Nothing Then LicClient = New LicenseClient

        Dim menupath As String
        Dim i As Integer
        'Statisch versteckt
        menupath = RegServer.GetMachineTopSetting("MenuPath", "")
        If Not menupath = "" Then
            ' The AdminTools folder itself follows HideAdminToolsInSTART. hideAll does not cover
            ' it, so it is set apart from the product shortcuts.
            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools", Not HideAdminToolsInSTART)
            Dim SMAPFolder As String = LicClient.SMAPFolder
            Dim allAvailableProducts As LIC_PRODUCTS() = LicClient.GetAllAvailableProducts(True)

            ' With no licensed products every shortcut keeps its current attributes. Otherwise all
            ' are hidden first and each product reveals its own, so a shortcut ends visible if any
            ' licensed product lists it.
            If allAvailableProducts.Length > 0 Then
                hideAll(menupath)
                For i = 0 To allAvailableProducts.Length - 1
                    ' Several products reveal the same shortcut, which only sets the same
                    ' attribute again. Products without a case here reveal nothing.
                    Select Case allAvailableProducts(i)
                        Case LIC_PRODUCTS.MODULAR_ASSEMBLY_ADVANCED
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\ASMFactory.lnk", True)
                        Case LIC_PRODUCTS.PF_ADVANCED
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.PF_CANG_ADMIN
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.ORG_ADMIN
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\Organizer.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Organizer Administrator.lnk", True)
                        Case LIC_PRODUCTS.PART_FACTORY_ADVANCED
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFactory.lnk", True)
                        Case LIC_PRODUCTS.PF_ADMIN
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.PART_KEEPER
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartKeeper.lnk", True)
                        Case LIC_PRODUCTS.SMAP3D
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\Organizer.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Organizer Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\CustomEdgeBar Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\CustomEdgeBar.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PFAdvanced.lnk", True)
                        Case LIC_PRODUCTS.ADMINTOOLS
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.PIPING
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\Piping.lnk", True)
                        Case LIC_PRODUCTS.PF_CANG
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.PLOTTING
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Plotting Administrator.lnk", True)
                        Case LIC_PRODUCTS.ASSETS_ADMIN
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.ASSETS
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\SMAP 3D\PartFinder.lnk", True)
                        Case LIC_PRODUCTS.ADMINTOOLS_VIEWU
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\ViewUpdater Administrator.lnk", True)
                        Case LIC_PRODUCTS.QP_QUOTATIONPROJECT
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\QS Administrator.lnk", True)
                            ChangeLNKVisibility(menupath, "RenvoLia\AdminTools\QP Administrator.lnk", True)
                        Case LIC_PRODUCTS.SMARTWORK
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\SmartWork.lnk", True)
                        Case LIC_PRODUCTS.SUPERVISOR
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\Supervisor.lnk", True)
                        Case LIC_PRODUCTS.MODULDESIGNER
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\ModuleDesigner.lnk", True)
                        Case LIC_PRODUCTS.LAYOUTEDITOR
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\LayoutEditor.lnk", True)
                        Case LIC_PRODUCTS.FACTORY_ARCHITECT
                            ChangeLNKVisibility(menupath, "RenvoLia\Layout Planning\MAFactory.lnk", True)
                    End Select
                Next

            End If
        End If
    End Sub

    ''' <summary>
    ''' Hides every shortcut that some product case in ChangeLNK can reveal, so the reveal pass
    ''' starts from a known state.
    ''' </summary>
    Private Sub hideAll(MenuPath As String)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\CustomEdgeBar Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\Organizer Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\Plotting Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\ViewUpdater Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\QS Administrator.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\AdminTools\QP Administrator.lnk", False)

        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\ASMFactory.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\Piping.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\Supervisor.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\ModuleDesigner.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\LayoutEditor.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\MAFactory.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\Layout Planning\SmartWork.lnk", False)

        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\CustomEdgeBar.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\Organizer.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\PartFactory.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\PartFinder.lnk", False)

        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\PartKeeper.lnk", False)
        ChangeLNKVisibility(MenuPath, "RenvoLia\SMAP 3D\PFAdvanced.lnk", False)
    End Sub

    ''' <summary>
    ''' Relativ zum MenuPath
    ''' </summary>
    ''' <param name="MenuPath"></param>
    ''' <param name="ParsePath"></param>
    ''' <param name="Visible"></param>
    ''' <remarks></remarks>
    Private Sub ChangeLNKVisibility(ByVal MenuPath As String, ByVal ParsePath As String, ByVal Visible As Boolean)
        ' A missing shortcut or denied access raises here and is ignored, so the remaining
        ' shortcuts are still processed.
        Try

            ' Normal clears every other attribute, such as ReadOnly. Hidden likewise replaces the
            ' existing attributes rather than adding to them.
            If Visible Then
                System.IO.File.SetAttributes(FileServer.BuildPath(MenuPath, ParsePath), IO.FileAttributes.Normal)
            Else
                System.IO.File.SetAttributes(FileServer.BuildPath(MenuPath, ParsePath), IO.FileAttributes.Hidden)
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' AddToolSettings is a 1-based flat list of name/value pairs: item i is the value name and
    ''' item i + 1 its data. With an odd count the last, unpaired item is skipped.
    ''' </summary>
    Private Sub WriteAddtool()
        Dim i As Integer
        Dim RefreshSM As Boolean
        ' With 4 items, i takes 1 and 3, so items 2 and 4 are written as the values of names 1 and
        ' 3.
        For i = 1 To AddToolSettings.Count - 1 Step 2
            RegServer.SaveMachineSetting("AddTool", AddToolSettings(i), AddToolSettings(i + 1))
            ' A substring test on the value: 18 contains 8 and turns RefreshSM on, and 10 needs
            ' its own test. Once set, RefreshSM stays True for the rest of the loop.
            If InStr(AddToolSettings(i + 1), "8", CompareMethod.Binary) > 0 Or InStr(AddToolSettings(i + 1), "9", CompareMethod.Binary) > 0 Or InStr(AddToolSettings(i + 1), "10", CompareMethod.Binary) > 0 Then
                RefreshSM = True
            End If
        Next
        ' Fresh GUIDs give both values new content on every run, even when the pairs themselves
        ' are unchanged.
        RegServer.SaveMachineSetting("AddTool", "refresh", System.Guid.NewGuid().ToString())

        RegServer.SaveMachineSetting("AddTool", "RefreshSM", System.Guid.NewGuid().ToString())

        ' Runs after all pairs are stored, with the digit tests above choosing registration or
        ' removal.
        RegisterSmartWork(RefreshSM)


        ChangePFSubstituteInRegistry()
    End Sub

    Private Sub RegisterSmartWork(bSmartWork As Boolean)

        ' Late-bound COM call through the ProgID. A class that cannot be created or a failing
        ' method is ignored.
        Try
            Dim dummy As Object
            dummy = CreateObject("LPAddTool6.AddTool")
            ' False unregisters the component whenever no stored value matched the digit tests in
            ' WriteAddtool.
            If bSmartWork Then
                dummy.IniReg()
            Else
                dummy.DeleteReg()
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' UseSmap creates the key if needed and sets UseBRIDAVEX. Otherwise the value is removed.
    ''' SetValue stores a Boolean as the string "True".
    ''' </summary>
    Private Sub ChangePFSubstituteInRegistry()
        Dim regKey As Microsoft.Win32.RegistryKey
        If UseSmap Then
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\RenvoLia.NET\SMAP", True)
            If regKey Is Nothing Then
                ' The key returned by CreateSubKey is closed, and the path is reopened with write
                ' access before SetValue.
                Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\RenvoLia.NET\SMAP").Close()
                regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\RenvoLia.NET\SMAP", True)
            End If

            regKey.SetValue("UseBRIDAVEX", True)
            regKey.Close()
        Else
            regKey = Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\RenvoLia.NET\SMAP", True)
            If Not regKey Is Nothing Then
                Try
                    ' DeleteValue throws when the value is absent, and that case is ignored.
                    regKey.DeleteValue("UseBRIDAVEX")
                Catch ex As Exception
                End Try
                regKey.Close()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Runs before WriteAddtool in RunSMAPAgent. Any failure to create the COM object or call
    ''' IniReg is ignored.
    ''' </summary>
    Private Sub AdtoolInireg()
        Try
            Dim dummy As Object
            dummy = CreateObject("AddTool6.Tool")
            dummy.IniReg()

        Catch ex As Exception
        End Try

    End Sub


    Private Sub ReadAddtoolSets()
        If LicClient Is Nothing Then LicClient = New LicenseClient
        ' Only the NO_SMAP_INSTALLED result skips loading the pairs. Any other result uses
        ' Settings.AddToolString.
        If Not Settings.LoadSettings(LicClient, False, 0) = Settings.LOAD_SETTINGS_RESULT.NO_SMAP_INSTALLED Then
            ' Splits on #T#, so A#T#1#T#B#T#2 gives A, 1, B, 2, which WriteAddtool stores as A=1
            ' and B=2. Split returns at least one element, so an empty string yields one empty
            ' item.
            Dim values As String() = Split(Settings.AddToolString, "#T#")
            If values.Length > 0 Then
                ' Assigning the backing field replaces any earlier collection. Items are added
                ' without keys and are indexed from 1.
                _AddToolSettings = New Collection
                Dim i As Integer
                For i = 0 To values.Length - 1
                    AddToolSettings.Add(values(i), Nothing, Nothing, Nothing)
                Next
            End If
        End If
        ' Both flags come from Settings even when loading the pairs was skipped.
        _UseSmap = Settings.UseSMAP6InSE
        _HideAdminToolsInSTART = Settings.HideAdminToolsInSTART
    End Sub

    ''' <summary>
    ''' Filled by ReadAddtoolSets. When True, ChangeLNK hides the AdminTools folder.
    ''' </summary>
    Public Property HideAdminToolsInSTART As Boolean
End Class
