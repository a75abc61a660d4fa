using System.Collections.Generic;
using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using ELicenseType = GardeFen.Managers.AILicenseManager.ELicenseType;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// The fields of the edge-bar control that MyEdgeBarControl.cs uses.
    /// </summary>
    public partial class MyEdgeBarControl
    {
        /// <summary>The wizard's pages (assembly, inputs, rules, models, player).</summary>
        private WizardManager<MyEdgeBarControl> _Pages;
        private ActionManager _actionManager;
        private AppSettings _appSettings;
        private SolidEdge.Framework.Interop.Application _seApp;
        private AssemblyDocument _asmDoc;
        /// <summary>The occurrence the control works on when it runs as a worker for a sub-configuration.</summary>
        private Occurrence _asmOcc;
        private DataModel _data;
        private ExpressRunner _currentRunner;
        private ExpressCompiler _compiler;
        /// <summary>Folder and file name of the assembly, read from the document on first use.</summary>
        private string _AsmPath;
        private string _AsmFile;
        /// <summary>The folder relative references are resolved against (the master assembly's when a worker).</summary>
        internal string MasterBasePath;
        /// <summary>Set while the pages are filled from the data model, so their change events are ignored.</summary>
        private bool IsUserInterfaceRendering;
        /// <summary>The last failed compile and the page it was started from.</summary>
        internal CompilerResult LastCompilerResult;
        internal string LastOffendingPage;
        private ModelRunContext _runnerContext;
        private SystemIconsImageList _sysIcons;
        /// <summary>The host's highlight set of the picked models, and its items saved while something else is shown.</summary>
        private HighlightSet _hlSet;
        private List<object> _highlightSetBackup;
        /// <summary>The host's highlight colour, read once.</summary>
        private int? _highlightColor;
        private bool _addinInitialized;
        private bool _pageInitialized;
        private bool _pageIsSelected;
        /// <summary>Set while the control changes the licence itself, so its own check-in/out events are ignored.</summary>
        private bool _eventLocked;
        private bool _workerMode;
        /// <summary>Why the licence was refused, shown on the disabled page.</summary>
        private string _license_error;
        /// <summary>Why the data model could not be read from the document, shown when the page opens.</summary>
        private string _rule_loading_error;

        /// <summary>The licence tier the control works with.</summary>
        public ELicenseType AddinLicense { get; set; } = ELicenseType.unlicensed;

        /// <summary>Unit suffixes of the settings' length and angle units ("mm", "°"…), shown beside input fields.</summary>
        public string UOML => Settings.UOMLength.GetDescriptionFromEnum();
        public string UOMA => Settings.UOMAngle.GetDescriptionFromEnum();

        /// <summary>The control's DPI, read when it is laid out.</summary>
        public float CurrentDPI { get; private set; }

        /// <summary>Set by the player page while the web form is being rendered.</summary>
        public bool IsWebPageRendering { get; set; }

        /// <summary>Set by the add-in when the host removes the page.</summary>
        public bool EdgeBarPageUnloading { get; set; }
    }
}
