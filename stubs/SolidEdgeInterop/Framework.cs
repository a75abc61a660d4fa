// Stand-in: declarations of the CAD host's framework automation types (SolidEdge.Framework.Interop)
// that the parts call and 031_SolidEdgeFrameworkInterop does not declare; the host
// stand-in in stubs/SolidEdgeHost implements them. Every type is partial so that more members can be
// added in other files of this folder.
#pragma warning disable CS1591
namespace SolidEdge.Framework.Interop
{
    using System;
    using System.Collections;

    public enum DocumentTypeConstants
    {
        igUnknownDocument = 0,
        igPartDocument = 1,
        igDraftDocument = 2,
        igAssemblyDocument = 3,
        igSheetMetalDocument = 4,
        igWeldmentDocument = 5,
        igWeldmentAssemblyDocument = 6,
        igSyncPartDocument = 7,
        igSyncSheetMetalDocument = 8,
        igSyncAssemblyDocument = 9,
    }

    public enum ApplicationGlobalConstants
    {
        seApplicationGlobalDefaultUserLangID = 1,
        seApplicationGlobalStartEnvironmentSyncOrOrdered,
        seApplicationGlobalOpenAsReadOnly3DFile,
        seApplicationGlobalOpenAsReadOnly3DFile_IndirectFiles,
        seApplicationGlobalSessionDraftOpenInactive,
        seApplicationGlobalMatTableFolder,
        seApplicationGlobalOfflineMode,
        seApplicationGlobalHoleSizeFile,
        seApplicationGlobalApplicationColorScheme,
        seApplicationGlobalColorSelected,
        seApplicationGlobalDraftSaveAsPDFSheetOptions,
        seApplicationGlobalDraftSaveAsPDFUseIndividualSheetSizes,
    }

    /// <summary>Kinds of the objects a selection or collection hands out (Type property).</summary>
    public enum ObjectType
    {
        igUnknownObject = 0,
        igPart = 1,
        igSubAssembly,
        igOccurrence,
        igVariable,
        igDimension,
        igFeature,
        igRelation,
        igSheet,
        igDrawingView,
        igDocument,
    }

    /// <summary>
    /// Unit kinds of UnitsOfMeasure, numbered as the calculators pass them as plain numbers
    /// (FormatUnit(1, …) lengths, 2 angles, 3 weights, 4 times, 12 speeds, 13 areas, 15 expansion
    /// coefficients, 16 densities, 26 forces, 27 stresses, 30 specific heats, 37 velocities, 48 powers,
    /// 53 conductivities, 58 plain numbers, 59 torques).
    /// </summary>
    public enum UnitTypeConstants
    {
        igUnitDistance = 1,
        igUnitAngle = 2,
        igUnitMass = 3,
        igUnitTime = 4,
        igUnitAngularVelocity = 12,
        igUnitArea = 13,
        igUnitCoefficientOfThermalExpansion = 15,
        igUnitDensity = 16,
        igUnitForce = 26,
        igUnitPressureOrStress = 27,
        igUnitHeatCapacity = 30,
        igUnitLinearVelocity = 37,
        igUnitPower = 48,
        igUnitThermalConductivity = 53,
        igUnitScalar = 58,
        igUnitTorque = 59,
        igUnitMolarHeatCapacity = 100,
        igUnitLength = igUnitDistance,
        igDistanceUnits = igUnitDistance,
        igForceUnits = igUnitForce,
        igUnitMaterialDensity = igUnitDensity,
        igUnitForcePerArea = igUnitPressureOrStress,
        igUnitLinearExpansivity = igUnitCoefficientOfThermalExpansion,
    }

    public enum SEUnitTypeConstants
    {
        seUnitLength = 1,
        seUnitAngle = 2,
        seUnitWeight,
        seUnitMassForce,
        seUnitTime,
    }

    public enum SeConnectMode { seConnectAtStartup = 0, seConnectByUser = 1, seConnectExternally = 2, seConnectFromLoadAddIn = 3 }
    public enum SeDisconnectMode { seDisconnectAtShutdown = 0, seDisconnectByUser = 1, seDisconnectExternally = 2 }
    public enum SeButtonStyle { seButtonAutomatic = 0, seButtonIconOnly, seButtonCaptionOnly, seButtonIconAndCaption, seButtonIconAndCaptionBelow }
    public enum ShortCutMenuContextConstants { seShortCutForView = 0, seShortCutForGraphicLocate, seShortCutForFeaturePathFinder, seShortCutForFeaturePathFinderDocument }
    public enum SeImageQualityType { seImageQualityLow = 0, seImageQualityMedium, seImageQualityHigh }
    public enum SeRenderModeType { seRenderModeWireframe = 0, seRenderModeSmooth, seRenderModeSmoothVHL }
    public enum LinksUpdateOption { seLinksUpdateNone = 0, seLinksUpdate }
    public enum DocumentAccess { seReadWrite = 0, seReadOnly }
    public enum NotifyOption { seNotifyNone = 0, seNotify }
    public enum InterDocumentUpdateMode { seActiveDocumentOnly = 0, seAllOpenDocuments }

    /// <summary>The host program.</summary>
    public partial interface Application
    {
        /// <summary>
        /// Unlike the host's interop interfaces, which carry ComImport and Guid attributes, this
        /// stub interface and the others declared as plain partial interfaces here have neither.
        /// They therefore have no COM identity: only .NET objects whose classes implement them can
        /// be cast to them, and a COM object of the host cannot.
        /// </summary>
        Documents Documents { get; }
        object ActiveDocument { get; }
        DocumentTypeConstants ActiveDocumentType { get; }
        /// <summary>Name of the active environment ("Part", "SheetMetal", "Assembly", "Detail").</summary>
        string ActiveEnvironment { get; }
        SelectSet ActiveSelectSet { get; }
        object ActiveWindow { get; }
        Windows Windows { get; }
        AddIns AddIns { get; }
        Environments Environments { get; }
        bool Visible { get; set; }
        bool DisplayAlerts { get; set; }
        bool DelayCompute { get; set; }
        bool ScreenUpdating { get; set; }
        bool Interactive { get; set; }
        string StatusBar { get; set; }
        string Version { get; }
        string Name { get; }
        string RegistryPath { get; }
        int hWnd { get; }
        void Quit();
        void DoIdle();
        void StartCommand(object CommandID);
        void GetGlobalParameter(ApplicationGlobalConstants Parameter, ref object Value);
        void SetGlobalParameter(ApplicationGlobalConstants Parameter, object Value);
        MatTable GetMaterialTable();
    }

    public partial interface Documents : IEnumerable
    {
        int Count { get; }
        object Application { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        object Add(string ProgID = null, object TemplateDoc = null);
        object Open(string Filename, object DocRelationAutoServer = null, object AltPath = null, object RecognizeFeaturesIfPartTemplate = null, object RevisionRuleOption = null, object StopFileOpenIfRevisionRuleNotApplicable = null);
        void Close();
        void CloseDocument(string Filename, object SaveChanges = null, object FileName2 = null, object RouteWorkbook = null);
    }

    /// <summary>What every document of the host has.</summary>
    public partial interface SolidEdgeDocument
    {
        Application Application { get; }
        string Name { get; }
        string FullName { get; }
        string Path { get; }
        DocumentTypeConstants Type { get; }
        bool ReadOnly { get; }
        bool Dirty { get; set; }
        Variables Variables { get; }
        PropertySets Properties { get; }
        SummaryInfo SummaryInfo { get; }
        UnitsOfMeasure UnitsOfMeasure { get; }
        SelectSet SelectSet { get; }
        Windows Windows { get; }
        void Activate();
        void Save();
        void SaveAs(string NewName, object IsATemplate = null, object FileFormat = null, object ReadOnlyEnforced = null, object ReadOnlyRecommended = null, object NewStatus = null, object CreateBackup = null, object UpdateLinkInContainer = null, object UpdateAllLinksInContainer = null);
        void Close(object SaveChanges = null, object FileName = null, object RouteWorkbook = null);
    }

    public partial interface Variables : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        object Add(string pName, string pFormula, object UnitsType = null);
        void Edit(string Name, string Formula);
        object Translate(string VariableName);
        object Query(string pFindCriterium, object NamedBy = null, object VarType = null, object CaseInsensitive = null);
    }

    /// <summary>One variable of a document; its Value is in database units (metres, radians).</summary>
    public partial interface variable
    {
        string Name { get; set; }
        string DisplayName { get; set; }
        double Value { get; set; }
        string Formula { get; set; }
        int UnitsType { get; }
        void Delete();
    }

    public partial interface PropertySets : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        void Save();
        void Open(string Filename, bool ReadOnly = false);
        void Close();
    }

    public partial interface Properties : IEnumerable
    {
        int Count { get; }
        string Name { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        object Add(object Name, object Value);
        void Save();
    }

    public partial interface Property
    {
        string Name { get; }
        object Value { get; set; }
        void Delete();
    }

    public partial interface SummaryInfo
    {
        string Author { get; set; }
        string Title { get; set; }
        string Subject { get; set; }
        string Keywords { get; set; }
        string Comments { get; set; }
        string DocumentNumber { get; set; }
        string ProjectName { get; set; }
        string RevisionNumber { get; set; }
    }

    public partial interface UnitsOfMeasure : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        /// <summary>Database value (metres, radians) to text in the document's units.</summary>
        object FormatUnit(int UnitType, double Value, object PrecisionConstant = null);
        /// <summary>Text in the document's units (or with a unit suffix) to the database value.</summary>
        object ParseUnit(int UnitType, string Text);
    }

    public partial interface UnitOfMeasure
    {
        int Type { get; }
        int Units { get; set; }
        int Precision { get; set; }
    }

    public partial interface SelectSet : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
        void Add(object Dispatch);
        void Remove(object Index);
        void RemoveAll();
    }

    public partial interface Windows : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
    }

    public partial interface Window
    {
        string Caption { get; set; }
        object View { get; }
        object Document { get; }
        int WindowState { get; set; }
        int hWnd { get; }
    }

    public partial interface View
    {
        void Fit();
        void Update();
        SeRenderModeType RenderModeType { get; set; }
    }

    public partial interface FaceStyles : IEnumerable
    {
        int Count { get; }
        FaceStyle Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] FaceStyle this[object Index] { get; }
        FaceStyle Add(string StyleName, string ParentName);
    }

    public partial interface FaceStyle
    {
        string StyleName { get; set; }
        double AmbientRed { get; set; }
        double AmbientGreen { get; set; }
        double AmbientBlue { get; set; }
        double DiffuseRed { get; set; }
        double DiffuseGreen { get; set; }
        double DiffuseBlue { get; set; }
        double Opacity { get; set; }
    }

    public partial interface AddIns : IEnumerable
    {
        int Count { get; }
        AddIn Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] AddIn this[object Index] { get; }
    }

    /// <summary>The host's handle of one loaded add-in.</summary>
    public partial interface AddIn
    {
        string Description { get; set; }
        string ProgID { get; }
        string GUID { get; }
        bool Visible { get; set; }
        bool Connect { get; set; }
        int GuiVersion { get; set; }
        object Object { get; set; }
        object Application { get; }
    }

    public partial interface ISEAddInEx : AddIn
    {
        void SetAddInInfoEx(string ResourceFilename, string EnvironmentCatID, string CategoryName, int IDColorBitmapMedium, int IDColorBitmapLarge, int IDMonochromeBitmapMedium, int IDMonochromeBitmapLarge, int NumberOfCommands, ref Array CommandNames, ref Array CommandIDs);
        CommandBarButton AddCommandBarButton(string EnvironmentCatID, string CommandBarName, int CommandID);
    }

    public partial interface ISEAddInEx2 : ISEAddInEx
    {
    }

    public partial interface CommandBarButton
    {
        SeButtonStyle Style { get; set; }
        int CommandID { get; }
        string Caption { get; }
    }

    public partial interface Environments : IEnumerable
    {
        int Count { get; }
        object Item(object Index);
        [System.Runtime.CompilerServices.IndexerName("Default")] object this[object Index] { get; }
    }

    public partial interface Environment
    {
        string Name { get; }
        string CATID { get; }
    }

    public partial interface InterDocumentUpdate
    {
        InterDocumentUpdateMode Mode { get; set; }
    }

    public partial interface Reference
    {
        object Object { get; }
        object Parent { get; }
    }

    public partial interface Layer
    {
        string Name { get; set; }
        bool Show { get; set; }
    }

    /// <summary>The add-in object itself (created by the host when it loads the add-in).</summary>
    public partial interface ISolidEdgeAddIn
    {
        void OnConnection(object Application, SeConnectMode ConnectMode, AddIn AddInInstance);
        void OnConnectToEnvironment(string EnvCatID, object pEnvironmentDispatch, bool bFirstTime);
        void OnDisconnection(SeDisconnectMode DisconnectMode);
    }

    /// <summary>Sink advised on the AddIn: the host raises the add-in's commands through it.</summary>
    public partial interface ISEAddInEvents
    {
        /// <summary>
        /// The host's event sink interfaces carry the IID and DispId numbers the host raises events
        /// through, but this stub declares none. An implementation of it therefore cannot be
        /// advised as a connection-point sink on a COM object of the host; it can only be called
        /// directly as a .NET interface.
        /// </summary>
        void OnCommand(int CommandID);
        void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID);
        void OnCommandUpdateUI(int CommandID, ref int CommandFlags, out string MenuItemText, ref int BitmapID);
    }

    /// <summary>Sink advised on the AddIn: commands with the context they run in.</summary>
    public partial interface ISEAddInEventsEx2
    {
        void OnCommand(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet);
        void OnCommandHelp(int hFrameWnd, int HelpCommandID, int CommandID);
        void OnCommandUpdateUI(int CommandID, ShortCutMenuContextConstants Context, DocumentTypeConstants ActiveDocumentType, object pActiveDocument, object pActiveWindow, object pActiveSelectSet, ref int CommandFlags, out string MenuItemText, ref int BitmapID);
        void OnCommandOnLineHelp(int HelpCommandID, int CommandID, out string HelpURL);
    }

    /// <summary>Sink advised on the AddIn: the host asks for the add-in's edge-bar pages through it.</summary>
    public partial interface ISEAddInEdgeBarEvents
    {
        void AddPage(object theDocument);
        void RemovePage(object theDocument);
        void IsPageDisplayable(object theDocument, string EnvironmentCatID, ref bool isDisplayable);
    }

    /// <summary>Sink advised on the Application: the right-click menu.</summary>
    public partial interface ISEShortCutMenuEvents
    {
        void BuildMenu(string EnvCatID, ShortCutMenuContextConstants Context, object pGraphicDispatch, ref Array MenuStrings, ref Array CommandIDs);
    }

    /// <summary>Edge bar of the host (the AddIn object implements it).</summary>
    public partial interface ISolidEdgeBar
    {
        int AddPage(object theDocument, string ResourceFilename, int nID, string Tooltip, int Options);
        void RemovePage(object theDocument, int hWnd, int Options);
        void SetActivePage(object theDocument, int hWnd, int Options);
    }

    public partial interface ISolidEdgeBarEx
    {
        int AddPageEx(object theDocument, string ResourceFilename, int nID, string Tooltip, int Options);
        void RemovePage(object theDocument, int hWnd, int Options);
        void SetActivePage(object theDocument, int hWnd, int Options);
    }

    /// <summary>Sink advised on the Application: document, window and command events.</summary>
    public partial interface ISEApplicationEvents
    {
        void AfterActiveDocumentChange(object theDocument);
        void AfterCommandRun(int theCommandID);
        void AfterDocumentOpen(object theDocument);
        void AfterDocumentPrint(object theDocument, int hDC, ref double ModelToDC, ref int Rect);
        void AfterDocumentSave(object theDocument);
        void AfterEnvironmentActivate(object theEnvironment);
        void AfterNewDocumentOpen(object theDocument);
        void AfterNewWindow(object theWindow);
        void AfterWindowActivate(object theWindow);
        void BeforeCommandRun(int theCommandID);
        void BeforeDocumentClose(object theDocument);
        void BeforeDocumentPrint(object theDocument, int hDC, ref double ModelToDC, ref int Rect);
        void BeforeEnvironmentDeactivate(object theEnvironment);
        void BeforeQuit();
        void BeforeWindowDeactivate(object theWindow);
        void BeforeDocumentSave(object theDocument);
    }

    public enum ApplicationLicenseEvent { ApplicationLicenseCheckout = 1, ApplicationLicenseCheckin }

    public partial interface ISEApplicationLicenseEvents
    {
        void OnApplicationLicense(ApplicationLicenseEvent Context, string FeatureName);
    }
}
