Option Explicit

Imports Microsoft.VisualBasic.Compatibility.VB6

''' <summary>
''' COM-registered add-in class. It receives application, edge-bar and shortcut-menu events,
''' while command events go to a separate Commands object.
''' </summary>
<System.Runtime.InteropServices.Guid("47A37F5C-CA66-4159-81D5-AF3B96C98B8D"), System.Runtime.InteropServices.ProgId("Addin_net.addin"), System.Runtime.InteropServices.ComVisible(True)>
Public Class addin
    Implements SolidEdge.Framework.Interop.ISolidEdgeAddIn, SolidEdge.Framework.Interop.ISEApplicationEvents, SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents, SolidEdge.Framework.Interop.ISEShortCutMenuEvents, IDisposable


#Region " addin"
#Region " Constructor "
    ''' <summary>
    ''' Runs from New with errors ignored. The edge-bar page collection is created only when
    ''' MapStrings returns 1, and OnConnection repeats this check.
    ''' </summary>
    Private Sub Class_Initialize_Renamed()
        On Error Resume Next
        Dim Value As Integer
        Value = MapStrings()

        If Value = 1 Then

            ' Assign all the properties in case the Language has changed
            Assign_strings_Components()

            pEdgeBarPages = New Collection
        End If
    End Sub

    Public Sub New()
        MyBase.New()
        Class_Initialize_Renamed()
    End Sub

#End Region

#Region " Destructor "
    Private Sub Class_Terminate_Renamed()
        On Error Resume Next    'Destructor should avoid making any calls that may raise an error.

        pApplication = Nothing
        pAddin = Nothing
    End Sub

#End Region

    'Strings to hold Command Names
    Dim strCommandNames(12) As String
    Dim mCommands As Commands

    'Variable for pointers to classes
    Dim lngParCommandID(12) As Integer
    ''' <summary>
    ''' Index i holds command ID i + 1 for the assembly environments, and BuildMenu returns
    ''' these IDs.
    ''' </summary>
    Dim lngAsmCommandID(12) As Integer

    ''' <summary>
    ''' Makes Dispose run its release steps only once.
    ''' </summary>
    Private disposedValue As Boolean = False


#Region "Add-in Communication"
#Region "ISolidEdgeAddIn Implementations"
#Region "ISolidEdgeAddIn.OnConnection"

    '/////////////////////////////////////////////////////////////////////////
    ' The OnConnection() method is part of the ISolidEdgeAddIn interface and 
    ' is called when an add-in is being loaded. If it returns successfully,
    ' an add-in should be prepared to receive calls from Solid Edge.
    '
    ' Function arguments:
    '
    ' Application     - Instance of the Solid Edge Application object the add-in
    '                   is being loaded into.
    '
    ' AddInInstance   - Instance of the Solid Edge AddIn object for the add-in.
    '                   This argument can be used with Advise/Unadvise to 
    '                   connect an add-in specific event handler to the add-in.
    '

    Private pAddin As SolidEdge.Framework.Interop.AddIn
    Private pApplication As SolidEdge.Framework.Interop.Application
#End Region

#Region "ISolidEdgeAddIn.OnConnection"
    Private Sub OnConnection(Application As Object, ConnectMode As SolidEdge.Framework.Interop.SeConnectMode, AddInInstance As SolidEdge.Framework.Interop.AddIn) Implements SolidEdge.Framework.Interop.ISolidEdgeAddIn.OnConnection

        ' Save away our objects for future use...

        pAddin = AddInInstance
        ' Throws if Application is not a Solid Edge Application object.
        pApplication = CType(Application, SolidEdge.Framework.Interop.Application)

        'Wire the event.
        EventManager.AddEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEApplicationEvents), pApplication)
        ' Edge-bar events come from the add-in object, while the other two interfaces come
        ' from the application.
        EventManager.AddEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents), pAddin)
        EventManager.AddEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEShortCutMenuEvents), pApplication)

        ' This might esay the problem with the addin being slow when expanding...
        mCommands = New Commands
        ' mCommands receives the add-in's command events, so it is wired to pAddin rather than
        ' to the application.
        EventManager.AddEventInterfaceConnection(mCommands, GetType(SolidEdge.Framework.Interop.ISEAddInEvents), pAddin)

        ' Pass pointers to the Application and AddIn objects to the Commands object.
        ' These pointers will be used later.
        mCommands.m_SEapp = CType(Application, SolidEdge.Framework.Interop.Application)
        mCommands.m_myAddIn = AddInInstance

        ' Set up the main AddIn options:
        AddInInstance.Description = Edit_ER    ' Description of the Add-In
        AddInInstance.GuiVersion = 1              ' GuiVersion

        ' All the work for each individual command has been put in the 
        ' Commands class module.

        AddInInstance.Visible = True

        ' i 947 QAID 1224  2013.04.06

        SEERCommon.LangID.DefaultLangID = Me.GetSolidEdgeLocale

        ' Throws if the LCID from GetSolidEdgeLocale is not a culture known to .NET. Nothing
        ' in OnConnection catches it.
        Dim ci As New System.Globalization.CultureInfo(SEERCommon.LangID.DefaultLangID)

        ' The UI culture is switched before the strings are mapped again below. Edit_ER, used
        ' above for the Description, was mapped in the constructor before this switch.
        System.Threading.Thread.CurrentThread.CurrentUICulture = ci

        Dim ciNeutral As System.Globalization.CultureInfo = ci.Parent
        ' Example: LCID 1033 (en-US) has the neutral parent "en" with LCID 9, and 1031 (de-DE)
        ' gives 7. A parent LCID of 0 falls back to 9.
        SEERCommon.LangID.DefaultNeutralLangID = If(ciNeutral.LCID <> 0, ciNeutral.LCID, 9)

        'Check for different language versions and change strings

        Dim Value As Integer

        ' This is the second mapping, after the culture change. As in the constructor, strings
        ' are reassigned only when MapStrings returns 1.
        Value = MapStrings()

        If Value = 1 Then

            Assign_strings_Components()

            'EdgeBar Pages
            If pEdgeBarPages Is Nothing Then

                ' Created only if the constructor did not create it, so pages already
                ' collected survive. If MapStrings never returns 1, pEdgeBarPages stays
                ' Nothing.
                pEdgeBarPages = New Collection

            End If

        End If

    End Sub


    '/////////////////////////////////////////////////////////////////////////
    ' Find the current Solid Edge locale
    '
    ' Function Arguments:
    '
    ' none

    Private Function GetSolidEdgeLocale() As Integer

        ' The default is 1033. A COMException from GetGlobalParameter switches to the
        ' installation data; any other exception propagates to OnConnection.
        Dim bolStatus As Boolean = False
        Dim objSEInstallData As SolidEdge.InstallData.Interop.SEInstallData
        ' Declared as Object because GetGlobalParameter writes the value back ByRef.
        ' Convert.ToInt32 below accepts whichever boxed numeric type comes back.
        Dim lngLocale As Object

        lngLocale = 1033

        Try
            pApplication.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID, lngLocale)
        Catch objException As System.Runtime.InteropServices.COMException
            bolStatus = True
        End Try

        If bolStatus = False Then

            GetSolidEdgeLocale = Convert.ToInt32(lngLocale)

        Else

            ' Created late-bound. If the installed path is empty, the result stays 1033, and a
            ' runtime language ID of 0 also maps to 1033.
            objSEInstallData = CreateObject("SolidEdge.InstallData")

            If Not objSEInstallData.GetInstalledPath = "" Then

                lngLocale = If(objSEInstallData.GetRuntimeLanguageID = 0,
                                  1033,
                                  objSEInstallData.GetRuntimeLanguageID)

            End If

            GetSolidEdgeLocale = CInt(lngLocale)

        End If

    End Function
#End Region

#Region "ISolidEdgeAddIn.OnConnectToEnvironment"
    ' The OnConnectToEnvironment() method is part of the ISolidEdgeAddIn
    ' interface. It is called once for each environment the add-in is connected
    ' to. 
    '
    ' An add-in should use the OnConnectToEnvironment() method to ...
    '
    ' - add commands to Solid Edge for each environment the add-in connects to.
    ' - add hooks to Solid Edge (for each environment the add-in connects to).
    ' - initialize hooks to Solid Edge (for each environment the add-in 
    '   connects to.                  '
    ' Function Arguments:
    '
    ' EnvCatID     - Temporary environment catalog id. The add-in wizard
    '               uses temporary environment catalog id's to identify 
    '               the environments.  These temporary id's should not be
    '               used in distributed add-ins. The OnConnectToEnvironment
    '               method will be called later with the permanent catalog
    '               id's which should be used to setup your commands,
    '               hooks, etc.
    '
    ' EnvDispatch   - Instance of Application object specific to the environment
    '               the add-in is being connected to.  Please see note below.
    '
    '
    ' bFirstTime    - Boolean value. TRUE if this is the first time that
    '               OnConnectToEnvironment has been called for this
    '               environment. FALSE otherwise.  This is useful for 
    '               determining if this is the first time loading an add-in
    '               or when checking to see if the add-in is already loaded 
    '               and simply needs an update.
    '
    ' NOTES:
    '  Many of the arguements passed to an add-in are useful only for very
    '  advanced usages. Your add-in will simply not use these arguments.
    '
    ' Note the following about environments:
    '   1. If there are no environments specified in the add-in registry when
    '      the add-in is built with the Addin Wizard this function will not
    '      be called.
    '
    '   2. If there are one or more environments specified in the add-in 
    '      registry then this function be called once per environment specified.
    '      Each time it is called, a different environment temporary id and
    '      Solid Edge application dispatch interface is used.
    '
    '   3. In the case of a "standalone" environment (where the add-in specifies
    '      its own environment where other existing Solid Edge environment tabs
    '      would not be displayed (for instance, the drawing viewer standalone add-in
    '      that comes with Solid Edge or the dimension palette environment), 
    '      this function is called once with a special temporary id. 
    '      In this situation, the EnvDispatch argument is a special Application object
    '      instance which can only create the custom environments. It does not expose 
    '      the regular Solid Edge environments. Therefore you should not attempt to 
    '      add regular commands, etc. in this situation.

    Private Sub OnConnectToEnvironment(EnvCatID As String, pEnvironmentDispatch As Object, bFirstTime As Boolean) Implements SolidEdge.Framework.Interop.ISolidEdgeAddIn.OnConnectToEnvironment

        ' Load the strings that represent the commands that this addin can support once at 
        ' the start, then for each environment we strip off the ones we don't need and add 
        ' the appropriate ID.
        ' The index into these arrays should be equivalent to the ID - 1.
        '
        ' NOTE: 
        '    It is a good idea to change the resource file number to a number other 
        '    than 101. You should also change the resource number used with the 
        '    ISEBarEx::AddPageEx or ISEBarEx::AddGroupEx when adding EdgeBar Page or
        '    Group information to the CSEResStrings.rc, resource.h files and
        '    in the .rgs file associated with the component.
        '    This is a recommended step to avoid conflict with any other resource
        '    file Solid Edge may pick up during the installation process or CCE 
        '    runtime.

        Dim pSEbar As SolidEdge.Framework.Interop.ISEAddInEx

        ' Cast to the extended add-in interface needed for SetAddInInfoEx. The check below
        ' only skips the setup when pAddin is Nothing.
        pSEbar = pAddin

        If pSEbar IsNot Nothing Then
            'AddIn Name
            'When the names are same, some weird crash. need to set different names for XP

            ' 1043 ultimate - EITI 1853 scope
            strCommandNames(0) = "Shaft_Designer" & Chr(10) &
                Edit_ShaftDesigner1 & Chr(10) & Edit_ShaftDesigner2 & Chr(10) & Edit_ShaftDesigner3
            ' Every entry, starting with entry 0 above, is a distinct internal name followed
            ' by three localized strings, separated by line feeds (Chr(10)). The array index
            ' is the command ID minus one, so entry 0 pairs with ID 1.
            strCommandNames(1) = "Cam_Designer" & Chr(10) &
                Edit_CamDesigner1 & Chr(10) & Edit_CamDesigner2 & Chr(10) & Edit_CamDesigner3
            strCommandNames(2) = "Spur_Gear_Designer" & Chr(10) &
                Edit_SpurGearDesigner1 & Chr(10) & Edit_SpurGearDesigner2 & Chr(10) & Edit_SpurGearDesigner3
            strCommandNames(3) = "Bevel_Gear_Designer" & Chr(10) &
                Edit_BevelGearDesigner1 & Chr(10) & Edit_BevelGearDesigner2 & Chr(10) & Edit_BevelGearDesigner3

            strCommandNames(4) = "Worm_Gear_Designer" & Chr(10) &
                Edit_WormGear1 & Chr(10) & Edit_WormGear2 & Chr(10) & Edit_WormGear3
            strCommandNames(5) = "Rack_Gear_Designer" & Chr(10) &
                Edit_Rackgear1 & Chr(10) & Edit_Rackgear2 & Chr(10) & Edit_Rackgear3

            strCommandNames(6) = "Sprockets_Designer" & Chr(10) &
                Edit_Chains1 & Chr(10) & Edit_Chains2 & Chr(10) & Edit_Chains3

            'SpringDesigner Ultimate 3869

            strCommandNames(7) = "Compression_Spring_Designer" & Chr(10) &
                Edit_CompSpringDesigner1 & Chr(10) & Edit_CompSpringDesigner2 & Chr(10) & Edit_CompSpringDesigner3

            strCommandNames(8) = "Extension_Spring_Designer" & Chr(10) &
                Edit_ExtenSpringDesigner1 & Chr(10) & Edit_ExtenSpringDesigner2 & Chr(10) & Edit_ExtenSpringDesigner3

            strCommandNames(9) = "Synch_Pulley_Designer" & Chr(10) &
            Edit_SynchPulley1 & Chr(10) & Edit_SynchPulley2 & Chr(10) & Edit_SynchPulley3

            strCommandNames(10) = "VBelt_Pulley_Designer" & Chr(10) &
            Edit_VPulley1 & Chr(10) & Edit_VPulley2 & Chr(10) & Edit_VPulley3

            strCommandNames(11) = "Beams_Designer" & Chr(10) &
            Edit_Beam1 & Chr(10) & Edit_Beam2 & Chr(10) & Edit_Beam3

            strCommandNames(12) = "Columns_Pulley_Designer" & Chr(10) &
            Edit_Column1 & Chr(10) & Edit_Column2 & Chr(10) & Edit_Column3


            '// Setup data for Parts menu for "part" environment
            If LCase(EnvCatID) = LCase("{26618396-09D6-11D1-BA07-080036230602}") Then

                ' Part commands get IDs 1 to 13, one per strCommandNames entry in the same
                ' order.
                lngParCommandID(0) = 1
                lngParCommandID(1) = 2
                lngParCommandID(2) = 3
                lngParCommandID(3) = 4
                lngParCommandID(4) = 5
                lngParCommandID(5) = 6
                lngParCommandID(6) = 7
                lngParCommandID(7) = 8
                lngParCommandID(8) = 9
                lngParCommandID(9) = 10
                lngParCommandID(10) = 11
                lngParCommandID(11) = 12
                lngParCommandID(12) = 13

                ' 13 is the command count. It must equal the length of strCommandNames and of
                ' the ID array, both declared with upper bound 12, which gives 13 elements.
                pSEbar.SetAddInInfoEx(ResourceFile, EnvCatID, Edit_ER, 1, 2,
                    1, 2, 13, strCommandNames,
                    lngParCommandID)

            End If
            '// Setup data for Insert menu for "assembly" environments
            If (LCase(EnvCatID) = LCase("{26618395-09D6-11D1-BA07-080036230602}")) Or (LCase(EnvCatID) = LCase("{2C3C2A72-3A4A-471D-98B5-E3A8CfA4A2BF}")) Then

                ' Both assembly catalog IDs get the same IDs 1 to 13. BuildMenu reads this
                ' array, so its entries stay 0 until an assembly environment has connected.
                lngAsmCommandID(0) = 1
                lngAsmCommandID(1) = 2
                lngAsmCommandID(2) = 3
                lngAsmCommandID(3) = 4
                lngAsmCommandID(4) = 5
                lngAsmCommandID(5) = 6
                lngAsmCommandID(6) = 7
                lngAsmCommandID(7) = 8
                lngAsmCommandID(8) = 9
                lngAsmCommandID(9) = 10
                lngAsmCommandID(10) = 11
                lngAsmCommandID(11) = 12
                lngAsmCommandID(12) = 13

                pSEbar.SetAddInInfoEx(ResourceFile, EnvCatID, Edit_ER, 1, 2,
                    1, 2,
                    13, strCommandNames, lngAsmCommandID)

            End If
        End If
        ' This add-in has no special processing to do for each environment
        ' that it connects to;   no specific toolbars, hooks, tasks, etc. 
        ' are needed for particular environments.

        ' The add-in wizard adds the code used by the mCommands object to activate
        ' an add-in specific command. Each ID refers to a specific add-in command
        ' and was setup via the SetAddInInfo or
        ' SetAddInInfoEx function. The mCommands object utilizes the CommandID values
        ' as array indexes into the CommandHints array to determine when and where
        ' add-in defined commands will be placed within the Solid Edge UI. The values
        ' also map directly back to the values used by the SetAddInInfo
        ' or SetAddInInfoEx function call above.

        ' It is important to check that the environment catid passed to this function
        ' matches the permanent environment catids known by your add-in (not the
        ' temporary catids used by the add-in wizard.)  Different catids may be
        ' passed to this function, depending on how your add-in is called / activated
        ' (e.g. the addin could be for part, assembly and draft but not for 
        ' a "standalone" environment).

        ' The pEnvironmentDispatch is ours. We must release it.

        If Not pEnvironmentDispatch Is Nothing Then
            ' Released for every environment, including ones that match neither catalog ID,
            ' since nothing here keeps it.
            If System.Runtime.InteropServices.Marshal.IsComObject(pEnvironmentDispatch) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(pEnvironmentDispatch)
        End If

    End Sub

#End Region

#Region "ISolidEdgeAddIn.OnDisconnection"
    '/////////////////////////////////////////////////////////////////////////
    ' The OnDisconnection() method is part of the ISolidEdgeAddIn interface and 
    ' is called when an add-in is being unloaded. 
    '
    ' An add-in should use the OnDisconnection() method to free up any
    ' resources that were allocated for this add-in.
    '
    ' Function arguments:
    '
    ' DisconnectMode - Solid Edge AddinDisconnectMode value which specifies 
    '                   why the add-in is being unloaded.
    '                   
    Private Sub OnDisconnection(DisconnectMode As SolidEdge.Framework.Interop.SeDisconnectMode) Implements SolidEdge.Framework.Interop.ISolidEdgeAddIn.OnDisconnection

        ' Need to free up any resources that were allocated by the add-in.

        'EdgeBar Pages
        On Error Resume Next

        ' Errors are ignored so that disconnection continues even if a page cannot be removed.
        RemoveAllEdgeBarPages()

    End Sub

#End Region
#End Region
#End Region

#Region "SE EdgeBar Pages"
#Region "Declarations"

    Private pEdgeBarPages As Collection

#End Region
#Region "Functions"

    ' Goal is to abstract code as much as possible to consolidate in Connect class.  Pages should now be able to live outside of this class, but should be modified to
    '   be used for your addins needs.
    Private Function AddEdgeBarPage(ByRef theDocument As Object) As Boolean
        ' Returns False both when a page for this document already exists and when AddPageEx
        ' yields no handle; in either case AddPage then releases the document. After an error,
        ' the failing statement is skipped and the next one runs.
        On Error Resume Next

        Dim bRetVal As Boolean
        Dim lPageHandle As Long
        Dim seBar As SolidEdge.Framework.Interop.ISolidEdgeBarEx
        Dim pUIApp As frmSEERStartUp

        ' Does a page for this SolidEdgeDocument (theDocument) already exist?
        Dim pPage As Object ' frmSEERStartUp
        For Each pPage In pEdgeBarPages
            ' Matching uses reference identity, so at most one page is created per document
            ' object.
            If pPage.Document Is theDocument Then Exit Function
        Next

        seBar = pAddin

        lPageHandle = seBar.AddPageEx(theDocument, ResourceFile, 101, Edit_ER, 2)

        ' A zero handle means no page was created.
        If lPageHandle Then
            pUIApp = New frmSEERStartUp
            pUIApp.EdgeBarPageHandle = lPageHandle

            'DW OCX issue. Reparent

            ChangeParentWindow(pUIApp.Handle.ToInt64(), pUIApp.EdgeBarPageHandle, False)

            ' Runs after the form has been reparented into the page window and before it is
            ' added and shown. The page keeps theDocument, which is why AddPage does not
            ' release it on success.
            pUIApp.Initialize(pAddin, theDocument)


            pEdgeBarPages.Add(pUIApp)

            pUIApp.Show()
            bRetVal = True
        End If

        Return bRetVal
    End Function

    ''' <summary>
    ''' Matches by reference identity and removes at most one page. The document itself is not
    ''' released here; RemovePage releases it after this returns.
    ''' </summary>
    Private Function RemoveEdgeBarPage(ByRef theDocument As Object) As Boolean
        On Error Resume Next

        Dim bRetVal As Boolean = False
        Dim lPageHandle As Integer
        Dim seBar As SolidEdge.Framework.Interop.ISolidEdgeBar

        seBar = pAddin

        ' VB Collection indexes start at 1, so vIdx tracks the 1-based position of pPage
        ' during the loop.
        Dim vIdx As Short
        vIdx = 1
        Dim pPage As Object  'frmSEERStartUp
        For Each pPage In pEdgeBarPages
            If pPage.Document Is theDocument Then
                lPageHandle = pPage.EdgeBarPageHandle
                bRetVal = True

                'Release the document from the page
                pPage.Document = Nothing

                ' The page has already dropped its document. Next the form closes and the
                ' edge-bar page is removed with the saved handle; only then does the entry
                ' leave the collection and the form get disposed.
                pPage.Close()
                seBar.RemovePage(theDocument, lPageHandle, 0)
                pEdgeBarPages.Remove(vIdx)

                'Release
                pPage.Dispose(True)

                '  Note that this line keeps the addin from Getting MDA Errors, but throws and
                '  Unhandled exception if commented out and you iconify then maximize the application
                pPage = Nothing
                ' The collection was just changed, so enumeration stops here.
                Exit For
            End If

            vIdx = vIdx + 1
        Next

        Return bRetVal
    End Function

    ''' <summary>
    ''' Called from OnDisconnection. Each page is torn down in the same order as in
    ''' RemoveEdgeBarPage, but here its document is released as well.
    ''' </summary>
    Private Sub RemoveAllEdgeBarPages()
        On Error Resume Next

        Dim lPageHandle As Integer
        Dim seBar As SolidEdge.Framework.Interop.ISolidEdgeBar

        seBar = pAddin

        Dim pPage As frmSEERStartUp
        Dim pDoc As SolidEdge.Framework.Interop.SolidEdgeDocument
        For Each pPage In pEdgeBarPages
            pDoc = pPage.Document

            ' Release the document from the page
            pPage.Document = Nothing

            lPageHandle = pPage.EdgeBarPageHandle

            pPage.Close()
            seBar.RemovePage(pDoc, lPageHandle, 0)

            ' This releases the document reference that the page kept when AddPage succeeded.
            ' Pages removed one at a time have their document released by the RemovePage
            ' handler instead.
            System.Runtime.InteropServices.Marshal.ReleaseComObject(pDoc)
            pDoc = Nothing
        Next

        Dim vIdx As Short
        ' The For bounds are read once, and each Remove(1) shifts the rest down. A collection
        ' of 3 is emptied by three Remove(1) calls. Removal is kept out of the For Each above
        ' so that the enumeration never runs over a changing collection.
        For vIdx = 1 To pEdgeBarPages.Count
            pEdgeBarPages.Remove(1)
        Next

    End Sub

#End Region
#End Region


#Region "Solid Edge part and asm environment implementation"

    ''' <summary>
    ''' Fills MenuStrings and CommandID with one item for the matching designer when a single
    ''' part carrying a SEER_Parameters custom property is selected in an assembly.
    ''' </summary>
    Public Sub BuildMenu(ByVal EnvCatID As String, ByVal Context As SolidEdge.Framework.Interop.ShortCutMenuContextConstants, ByVal pGraphicDispatch As Object, ByRef MenuStrings As System.Array, ByRef CommandID As System.Array) Implements SolidEdge.Framework.Interop.ISEShortCutMenuEvents.BuildMenu

        Dim arrSelectedSheets As SolidEdge.Framework.Interop.SelectSet
        Dim strDrawingPath As String
        Dim vtDocument As Object
        Dim strPath As String

        Dim strSeerType As String
        Dim strCommand As String

        Dim ComponentDocument As Object
        Dim CustPropDoc As Object
        Dim SeerDetails As Object
        Dim FailReadDocumentProperty As Boolean = False

        strPath = ""
        vtDocument = Nothing

        ' avoid datype mismatch 13 error, we cant use CreateObject yet since errors makes connection fail
        ' If the add-in is still loading, one error to the app may affect the add-in connection.
        If Not ((LCase(EnvCatID) = LCase("{26618395-09D6-11D1-BA07-080036230602}")) Or (LCase(EnvCatID) = LCase("{2C3C2A72-3A4A-471D-98B5-E3A8CfA4A2BF}"))) Then
            Exit Sub
        End If

        '***** We'll only show the menu if a SINGLE part was selected *****'
        arrSelectedSheets = pApplication.ActiveDocument.SelectSet

        ' Only a selection of exactly one part passes.
        If arrSelectedSheets.Count <> 1 OrElse arrSelectedSheets.Item(1).Type <> SolidEdge.Framework.Interop.ObjectType.igPart Then
            Exit Sub
        End If

        strDrawingPath = arrSelectedSheets.Item(1).Occurrencefilename

        Try
            vtDocument = CreateObject("Solidedge.fileproperties")
            vtDocument.Open(strDrawingPath, True)
            CustPropDoc = Nothing
            SeerDetails = Nothing
            ' Only a failure to create or open the file-properties object sets
            ' FailReadDocumentProperty. A missing Custom set or SEER_Parameters property is
            ' swallowed here and leaves strPath empty, so the loaded document is not consulted
            ' in that case.
            Try
                CustPropDoc = vtDocument("Custom")
                SeerDetails = CustPropDoc("SEER_Parameters")
                strPath = SeerDetails.value
            Catch ex As Exception

            Finally
                ' Release runs in reverse order of acquisition, and only for objects actually
                ' obtained, so a lookup that failed part-way still frees what it got.
                If Not SeerDetails Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(SeerDetails) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(SeerDetails)
                If Not CustPropDoc Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(CustPropDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CustPropDoc)
            End Try
            CustPropDoc = Nothing
            SeerDetails = Nothing
        Catch ex As Exception
            FailReadDocumentProperty = True
        Finally
            If Not vtDocument Is Nothing Then If Runtime.InteropServices.Marshal.IsComObject(vtDocument) Then Runtime.InteropServices.Marshal.ReleaseComObject(vtDocument)
            vtDocument = Nothing
        End Try

        If FailReadDocumentProperty Then
            ' Used when the file could not be read from disk. The same property is then read
            ' from the occurrence's loaded document.
            ComponentDocument = arrSelectedSheets.Item(1).OccurrenceDocument.Properties()

            CustPropDoc = Nothing
            SeerDetails = Nothing
            Try
                CustPropDoc = ComponentDocument("Custom")
                SeerDetails = CustPropDoc("SEER_Parameters")
                strPath = SeerDetails.value
            Catch ex As Exception

            Finally
                If Not SeerDetails Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(SeerDetails) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(SeerDetails)
                If Not CustPropDoc Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(CustPropDoc) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(CustPropDoc)
            End Try
            CustPropDoc = Nothing
            SeerDetails = Nothing
        End If

        '***** Find out if this  is a SEER sheets *****
        ' This is just dumb test
        strSeerType = Mid(strPath, 1, 4)    ' nominal size and type

        ' strSeerType holds at most four characters, so a short or empty strPath fails this
        ' test, and BuildMenu returns without setting MenuStrings or CommandID.
        If strSeerType = "SEER" Then
            ' Layout of strPath: characters 1 to 4 are "SEER", 5 and 6 are the component code,
            ' and 7 is the standard type. For "SEERSHx..." the code is "SH" and the standard
            ' type is "x".
            strCommand = Mid(strPath, 5, 2)    ' component type
            strStandardType = Mid(strPath, 7, 1)    '

            ' Each code takes the lngAsmCommandID entry at the same index as its
            ' strCommandNames entry. So SH uses index 0 (ID 1) and CO uses index 12 (ID 13),
            ' and a new code needs a matching entry in both arrays. An unknown code leaves
            ' both ByRef arrays as they were passed in.
            Select Case strCommand

                Case "SH"
                    Try
                        MenuStrings = New String() {Edit_ShaftDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(0)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "CM"
                    Try
                        MenuStrings = New String() {Edit_CamDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(1)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "SG"
                    Try
                        MenuStrings = New String() {Edit_SpurGearDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(2)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "BG"
                    Try
                        MenuStrings = New String() {Edit_BevelGearDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(3)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "WG"
                    Try
                        MenuStrings = New String() {Edit_WormGear4}
                        CommandID = New Integer() {lngAsmCommandID(4)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "RG"
                    Try
                        MenuStrings = New String() {Edit_Rackgear4}
                        CommandID = New Integer() {lngAsmCommandID(5)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "CH"
                    Try
                        MenuStrings = New String() {Edit_Chains4}
                        CommandID = New Integer() {lngAsmCommandID(6)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "CS"
                    Try
                        MenuStrings = New String() {Edit_CompSpringDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(7)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "ES"
                    Try
                        MenuStrings = New String() {Edit_ExtenSpringDesigner4}
                        CommandID = New Integer() {lngAsmCommandID(8)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "SB"
                    Try
                        MenuStrings = New String() {Edit_SynchPulley4}
                        CommandID = New Integer() {lngAsmCommandID(9)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "VB"
                    Try
                        MenuStrings = New String() {Edit_VPulley4}
                        CommandID = New Integer() {lngAsmCommandID(10)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "BE"
                    Try
                        MenuStrings = New String() {Edit_Beam4}
                        CommandID = New Integer() {lngAsmCommandID(11)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

                Case "CO"
                    Try
                        MenuStrings = New String() {Edit_Column4}
                        CommandID = New Integer() {lngAsmCommandID(12)}
                    Catch objException As Exception
                        MsgBox(objException.Message)
                    End Try

            End Select

            ComponentDocument = Nothing
            arrSelectedSheets = Nothing

        End If

    End Sub


#End Region


#Region " IDisposable Support "

    ''' <summary>
    ''' Every step runs even if an earlier one fails. Event connections are removed before
    ''' pApplication and pAddin, the objects they were made on, are released. disposedValue is
    ''' set even when disposing is False, so a later call does nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        On Error Resume Next
        If Not disposedValue Then
            If disposing Then
                EventManager.RemoveEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEApplicationEvents))
                EventManager.RemoveEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents))
                EventManager.RemoveEventInterfaceConnection(Me, GetType(SolidEdge.Framework.Interop.ISEShortCutMenuEvents))
                EventManager.RemoveEventInterfaceConnection(mCommands, GetType(SolidEdge.Framework.Interop.ISEAddInEvents))

                If pAddin IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(pAddin)
                    pAddin = Nothing
                End If

                If pApplication IsNot Nothing Then
                    System.Runtime.InteropServices.Marshal.ReleaseComObject(pApplication)
                    pApplication = Nothing
                End If

                If mCommands IsNot Nothing Then
                    mCommands.Dispose()
                End If
            End If
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region


#Region "ISEApplicationsevents Event Implementation"

    ''' <summary>
    ''' Each application event hands in an object that this add-in does not keep, so the
    ''' handlers below release it at once. A handler that needs the object later must not
    ''' release it here.
    ''' </summary>
    Public Sub AfterActiveDocumentChange(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterActiveDocumentChange
        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
    End Sub
    Public Sub BeforeDocumentClose(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeDocumentClose
        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
    End Sub
    Public Sub AfterEnvironmentActivate(ByVal theEnvironment As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterEnvironmentActivate
        If Not theEnvironment Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theEnvironment) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theEnvironment)
    End Sub
    Public Sub AfterWindowActivate(ByVal theWindow As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterWindowActivate
        On Error Resume Next
        If Not theWindow Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theWindow) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theWindow)
    End Sub

    Public Sub BeforeWindowDeactivate(ByVal theWindow As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeWindowDeactivate
        On Error Resume Next
        If Not theWindow Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theWindow) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theWindow)
    End Sub

    Public Sub BeforeEnvironmentDeactivate(ByVal theEnvironment As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeEnvironmentDeactivate
        On Error Resume Next
        If Not theEnvironment Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theEnvironment) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theEnvironment)
    End Sub

    Public Sub AfterNewDocumentOpen(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterNewDocumentOpen
        On Error Resume Next

        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub
    Public Sub AfterDocumentOpen(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterDocumentOpen
        On Error Resume Next

        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub
    Public Sub AfterDocumentPrint(ByVal theDocument As Object, ByVal hDC As Integer, ByRef ModelToDC As Double, ByRef Rect As Integer) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterDocumentPrint
        On Error Resume Next

        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub
    Public Sub AfterDocumentSave(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterDocumentSave
        On Error Resume Next

        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub

    Public Sub BeforeDocumentSave(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeDocumentSave
        On Error Resume Next

        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub
    Public Sub AfterNewWindow(ByVal theWindow As Object) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterNewWindow
        On Error Resume Next

        If Not theWindow Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theWindow) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theWindow)

    End Sub
    Public Sub BeforeDocumentPrint(ByVal theDocument As Object, ByVal hDC As Integer, ByRef ModelToDC As Double, ByRef Rect As Integer) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeDocumentPrint
        On Error Resume Next


        If Not theDocument Is Nothing Then If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)

    End Sub

    ''' <summary>
    ''' Required by ISEApplicationEvents; nothing is done on command runs or quit.
    ''' </summary>
    Sub ISEApplicationEvents_AfterCommandRun(ByVal theCommandID As Integer) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.AfterCommandRun

    End Sub

    Sub SolidEdge_Framework_Interop_ISEApplicationEvents_BeforeCommandRun(ByVal theCommandID As Integer) Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeCommandRun

    End Sub

    Sub SolidEdge_Framework_Interop_ISEApplicationEvents_BeforeQuit() Implements SolidEdge.Framework.Interop.ISEApplicationEvents.BeforeQuit

    End Sub


#End Region


#Region "ISEAddInEdgeBarEvents Event Implementation"
    ''' <summary>
    ''' A page is created only in the part and assembly environments. When it is created, the
    ''' page keeps theDocument, and RemovePage or RemoveAllEdgeBarPages releases it later.
    ''' Otherwise theDocument is released here at once.
    ''' </summary>
    Public Sub AddPage(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents.AddPage
        Dim bolIsPageDisplayable As Boolean = False

        If Not theDocument Is Nothing Then
            ' The comparison ignores case. Keep this list in step with IsPageDisplayable.
            If UCase(pApplication.ActiveEnvironment) = "PART" Or UCase(pApplication.ActiveEnvironment) = "ASSEMBLY" Or UCase(pApplication.ActiveEnvironment) = "DMASSEMBLY" Then
                bolIsPageDisplayable = AddEdgeBarPage(theDocument)
            End If
        End If

        If bolIsPageDisplayable = False Then
            If Not theDocument Is Nothing Then
                If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
            End If
        End If
    End Sub

    Public Sub RemovePage(ByVal theDocument As Object) Implements SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents.RemovePage
        RemoveEdgeBarPage(theDocument)
        ' Released after RemoveEdgeBarPage, which still needs it for matching and for
        ' seBar.RemovePage. It is released whether or not a page matched.
        If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
    End Sub

    ''' <summary>
    ''' The result depends only on the active environment; theDocument and EnvironmentCatID are
    ''' not consulted.
    ''' </summary>
    Public Sub IsPageDisplayable(ByVal theDocument As Object, ByVal EnvironmentCatID As String, ByRef isDisplayable As Boolean) Implements SolidEdge.Framework.Interop.ISEAddInEdgeBarEvents.IsPageDisplayable

        If UCase(pApplication.ActiveEnvironment) = "PART" Or UCase(pApplication.ActiveEnvironment) = "ASSEMBLY" Or UCase(pApplication.ActiveEnvironment) = "DMASSEMBLY" Then
            isDisplayable = True
        Else
            isDisplayable = False
        End If
        If System.Runtime.InteropServices.Marshal.IsComObject(theDocument) Then System.Runtime.InteropServices.Marshal.ReleaseComObject(theDocument)
    End Sub

#End Region

#End Region

End Class
