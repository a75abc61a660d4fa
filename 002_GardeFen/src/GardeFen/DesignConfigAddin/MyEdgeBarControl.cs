/*
 * Hosts the add-in's panel in a Solid Edge assembly window. It binds to the host application and
 * assembly, loads a rules data model from the document's storage, and runs a five-page wizard
 * through a WizardManager. It also handles licensing, language, theme, highlighting and selection.
 * Setup starts in one of three ways: page selection (a deferred _PageSelected that calls
 * InitEnvironment, LoadPages, then EnableDisableAddin), InitByDoc/InitByPage for facade use, or
 * InitAsWorker for a run against one occurrence. Shared state lives in _seApp, _asmDoc, _asmOcc,
 * _data and _Pages, plus flags such as _pageInitialized, _addinInitialized, _eventLocked and
 * LockEvents. Dispose(true) calls EdgeBarDispose, which tears all of it down.
 */
using System;
using System.ComponentModel;
using System.Diagnostics;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using Microsoft.Win32;
using Newtonsoft.Json;
using AddInStorage;
using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Assembly.Interop;
using SolidEdge.Constant.Interop;
using SolidEdge.Framework.Interop;
using SolidEdge.FrameworkSupport.Interop;
using System.Collections.Generic;
using System.Drawing;
using GardeFen.DesignConfigAddin.WizardPages;
using static GardeFen.BaseAddin.SolidEdgeAddIn;
using ELicenseType = GardeFen.Managers.AILicenseManager.ELicenseType;

namespace GardeFen.DesignConfigAddin
{
    /// <summary>
    /// EDGEBAR GUID = E45C05A2-9C17-4BD9-B5CB-33A41C8569F8
    /// </summary>
    public partial class MyEdgeBarControl : EdgeBarControl
    {
        /// <summary>
        /// EditAssemblyInPlace casts this id to SolidEdgeCommandConstants and starts it right after
        /// putting the target occurrence alone in the select set.
        /// </summary>
        private const int EditInPlaceCommandId = 57872;

        #region Names & Accessors

        /// <summary>
        /// Translate all UI strings related to myEdgeBarControl
        /// </summary>
        private void Translate()
        {
            // Each label is looked up by key with an English fallback and then copied into its
            // tooltip, so the two always match. InitializeLanguage calls this method again on
            // every language switch, including after the settings dialog closes with OK.
            this.tsbPackAndGo.Text = LanguageManager.LNG("myEdgeBarControl_tsbPackAndGo", "Pack and Go");
            this.tsbPackAndGo.ToolTipText = this.tsbPackAndGo.Text;
            this.tsbSubConfig.Text = LanguageManager.LNG("myEdgeBarControl_tsbSubConfig", "Switch to configurable subassembly");
            this.tsbSubConfig.ToolTipText = this.tsbSubConfig.Text;
            this.tsbSettings.Text = LanguageManager.LNG("myEdgeBarControl_tsbSettings", "Tools and Settings");
            this.tsbSettings.ToolTipText = this.tsbSettings.Text;
            this.tsiSearch.Text = LanguageManager.LNG("myEdgeBarControl_tsiSearch", "Search");
            this.tsiSearch.ToolTipText = this.tsiSearch.Text;
            this.toolStripTextBoxSearch.ToolTipText = LanguageManager.LNG("myEdgeBarControl_tsiSearchTip", "Press ENTER or F3 to search next");
            this.tsiSettings.Text = LanguageManager.LNG("myEdgeBarControl_tsiSettings", "Settings");
            this.tsiSettings.ToolTipText = this.tsiSettings.Text;
            this.tsiAbout.Text = LanguageManager.LNG("myEdgeBarControl_tsiAbout", "About");
            this.tsiAbout.ToolTipText = this.tsiAbout.Text;
            this.tslSteps.Text = LanguageManager.LNG("myEdgeBarControl_tslSteps", "Steps");
            this.tslSteps.ToolTipText = this.tslSteps.Text;
            // The license menu texts come from the shared CommonStrings table instead of
            // per-control keys, so they are the same in every add-in that uses that table.
            this.tsiReleaseLicense.Text = CommonStrings.License_Release;
            this.tsiReleaseLicense.ToolTipText = this.tsiReleaseLicense.Text;
            this.tsiSwitchLicense.Text = CommonStrings.License_Switch;
            this.tsiSwitchLicense.ToolTipText = this.tsiSwitchLicense.Text;
            this.tsiLicenseBasic.Text = CommonStrings.License_Basic;
            this.tsiLicenseStandard.Text = CommonStrings.License_Standard;
            this.tsiLicenseAdvanced.Text = CommonStrings.License_Advanced;
            this.tsiHelp.Text = CommonStrings.Help;
            // The step buttons are image-only, so only their tooltips need translating. Step 5
            // reuses the shared Play text.
            this.tsbStep1.ToolTipText = LanguageManager.LNG("myEdgeBarControl_tsbStep1", "Select models");
            this.tsbStep2.ToolTipText = LanguageManager.LNG("myEdgeBarControl_tsbStep2", "Collect fields");
            this.tsbStep3.ToolTipText = LanguageManager.LNG("myEdgeBarControl_tsbStep3", "Create rules");
            this.tsbStep4.ToolTipText = LanguageManager.LNG("myEdgeBarControl_tsbStep4", "Apply actions");
            this.tsbStep5.ToolTipText = CommonStrings.Play;
        }

        /// <summary>
        /// READONLY settings manager accessor
        /// </summary>
        public AppSettings Settings { get { return _appSettings; } }

        /// <summary>
        /// READONLY Solid Edge application reference
        /// </summary>
        public SolidEdge.Framework.Interop.Application SEApp { get { return _seApp; } }

        /// <summary>
        /// READONLY Solid Edge document reference
        /// </summary>
        public AssemblyDocument AsmDoc { get { return _asmDoc; } }

        /// <summary>
        /// READONLY Solid Edge occurrence reference. Can be NULL!
        /// </summary>
        public Occurrence AsmOcc { get { return _asmOcc; } }

        /// <summary>
        /// READONLY current assembly folder, always with no trailing slash.
        /// </summary>
        public string AsmPath
        {
            get
            {
                // Computed once from the document's full name, with non-printable characters
                // stripped, then cached in _AsmPath. PackAndGo and DoPackAndGo empty the cache to
                // force a fresh read. Path.GetDirectoryName drops the trailing separator, e.g.
                // C:\A\b.asm gives C:\A. Reading this while _asmDoc is null throws, which is why
                // InitAsWorker only touches it when an assembly was given.
                if (string.IsNullOrEmpty(_AsmPath))
                    _AsmPath = Path.GetDirectoryName(_asmDoc.FullName.StripNonPrintableCharacters());
                return _AsmPath;
            }
        }

        /// <summary>
        /// READONLY current assembly file name without path.
        /// </summary>
        public string AsmFile
        {
            get
            {
                // Cached the same way as AsmPath, e.g. C:\A\b.asm gives b.asm, and refreshed only
                // when _AsmFile is emptied.
                if (string.IsNullOrEmpty(_AsmFile))
                    _AsmFile = Path.GetFileName(_asmDoc.FullName.StripNonPrintableCharacters());
                return _AsmFile;
            }
        }

        /// <summary>
        /// READONLY data model reference
        /// </summary>
        public DataModel Data { get { return _data; } }

        /// <summary>
        /// READONLY Image-list for Models
        /// </summary>
        public ImageList ImageList { get { return MainImageList; } }

        /// <summary>
        /// READONLY Action manager
        /// </summary>
        public ActionManager Actions { get { return _actionManager; } }

        /// <summary>
        /// READONLY System icons image-list
        /// </summary>
        public SystemIconsImageList SystemImageList { get { return _sysIcons; } }

        /// <summary>
        /// READONLY wrapper to create and check expression engine
        /// </summary>
        public GardeFen.DesignConfigAddin.Engine.ExpressCompiler Compiler { get { return GetCompilerService(); } }

        /// <summary>
        /// READONLY returns current drawn wizard-page reference
        /// </summary>
        public IWizardPage<MyEdgeBarControl> CurrentPage { get { return (_Pages != null) ? _Pages.CurrentPage : null; } }

        /// <summary>
        /// READONLY current page key
        /// </summary>
        public string CurrentPageKey { get { return (_Pages != null) ? _Pages.CurrentKey : string.Empty; } }

        /// <summary>
        /// READONLY active worker model (could come from facade control)
        /// </summary>
        public bool IsWorkerMode { get { return _workerMode; } }

        /// <summary>
        /// READONLY return if current main doc is being edited in-place
        /// </summary>
        public bool IsSubConfig
        {
            get
            {
                // InPlaceActivated comes from the bound assembly. With no document bound, the
                // answer is false instead of an exception.
                return (_asmDoc != null) ? _asmDoc.InPlaceActivated : false;
            }
        }

        /// <summary>
        /// READONLY running context, not null when a designconfig has been launched by another process
        /// </summary>
        public ModelRunContext RunnerContext { get { return _runnerContext; } }

        /// <summary>
        /// Every addin can have an edgebar running in a single assembly window.
        /// If Solid Edge engages a ExpressRunner for one of them, all others addins must be signaled
        /// about this using IsConfigRunning flag. _currentRunner is the reference of the worker engaged.
        /// </summary>
        public ExpressRunner CurrentRunner { get { return _currentRunner; } }

        /// <summary>
        /// Returns TRUE if a DesignConfig worker is running
        /// </summary>
        public bool IsConfigRunning
        {
            get
            {
                // Two conditions are needed: a runner set through SetCurrentRunner, and its own
                // IsRunning flag. A runner that was set but has stopped counts as not running.
                return (CurrentRunner != null && CurrentRunner.IsRunning);
            }
        }

        /// <summary>
        /// Context for working with SEDC file API and models
        /// </summary>
        public SolidEdgeUtil.SolidEdgeContext KeyContext
        {
            get
            {
                // A new context is built on every read, so it reflects the current application,
                // document, occurrence and MasterBasePath. The lambda lets SolidEdgeUtil switch
                // this control's LockEvents flag on and off while it works.
                return new SolidEdgeUtil.SolidEdgeContext(_seApp, _asmDoc, _asmOcc, MasterBasePath, flag => this.LockEvents = flag);
            }
        }

        /// <summary>
        /// Return current DesignConfig window where to attach dialogs etc
        /// </summary>
        public IWin32Window Window { get
            {
                // Dialogs are parented to the Solid Edge main window once the application is
                // known. Before that, for example before AfterInitialize has bound it, they are
                // parented to this control.
                return (SEApp != null) ? SolidEdgeUtil.SolidEdgeWindow(SEApp) : this;
            } }

        /// <summary>
        /// Return Current Tier level 1-based (Basic=1, Standard=2, Full=3)
        /// </summary>
        public int TierLevel1Based { get { return (int)this.AddinLicense; } }

        /// <summary>
        /// Return Current Tier level 0-based (Basic=0, Standard=1, Full=2)
        /// </summary>
        public int TierLevel0Based { get { return this.TierLevel1Based - 1; } }

        /// <summary>
        /// Compare current license level
        /// </summary>
        /// <param name="lic"></param>
        /// <returns></returns>
        public bool LicenseGreaterOrEqualTo(ELicenseType lic)
        {
            // Compares the underlying enum values, so the result follows the numeric order of the
            // ELicenseType members.
            return (this.AddinLicense >= lic);
        }

        /// <summary>
        /// Compare current license level
        /// </summary>
        /// <param name="lic"></param>
        /// <returns></returns>
        public bool LicenseLessTo(ELicenseType lic)
        {
            return (this.AddinLicense < lic);
        }

        public bool IsBasicTier0License()
        {
            // True exactly when TierLevel1Based equals 1.
            return (this.TierLevel0Based == 0);
        }
        #endregion

        #region Constructor & Events
        /// <summary>
        /// Main constructor
        /// </summary>
        public MyEdgeBarControl()
        {
            // Both aggregates exist from construction on. InitEnvironment later binds the action
            // manager to this control, and EdgeBarDispose disposes both.
            _actionManager = new ActionManager();
            _sysIcons = new SystemIconsImageList();

            // InitializeComponent assigns a new container right after this, and Dispose only
            // disposes components when the field is non-null.
            components = null;
            LogDebug("Creating MyEdgeBarControl.");

            InitializeComponent();

            //Events
            this.PageSelected += new EventHandler(this.MyEdgeBarControl_PageSelected);
            // None of these handlers does setup work during construction. Page selection is what
            // triggers the deferred setup in _PageSelected, and EdgeBarDispose detaches the four
            // page handlers again.
            this.PageUnSelected += new EventHandler(this.MyEdgeBarControl_PageUnSelected);
            this.PageGotFocus += new EventHandler(this.MyEdgeBarControl_PageGotFocus);
            this.PageLostFocus += new EventHandler(this.MyEdgeBarControl_PageLostFocus);
            this.ThemeChanged += new EventHandler<ThemeChangedEventArgs>(this.MyEdgeBarControl_ThemeChanged);
            this.CheckInLicense += new EventHandler<string>(MyEdgeBarControl_CheckInLicense);
            this.CheckOutLicense += new EventHandler<string>(MyEdgeBarControl_CheckOutLicense);

            // custom menus
            toolStrip1.MakeToolTipOwnerDraw();
            toolTip1.MakeToolTipOwnerDraw();
        }

        /// <summary>
        /// Called as control is being displayed
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_AfterInitialize(object sender, EventArgs e)
        {
            LogDebug("MyEdgeBarControl: AfterInitialize event.");
            // The base document is cast with 'as', so a part or draft host leaves _asmDoc null
            // while _seApp is still bound.
            _seApp = base.Document?.Application;
            _asmDoc = base.Document as AssemblyDocument;
        }

        /// <summary>
        /// Called as control is loaded
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_Load(object sender, EventArgs e)
        {
            LogDebug("MyEdgeBarControl: Load event.");

            try
            {
                // HANDLED DPI MODE
                // Monitor:  Size: 53,3cm x 30cm (20.98" x 11.81") - Nominal: 27" - 16:9 ratio - Current resolution: 1920x1080 - RealDPI=82.10269
                // ScaleFactor 125%  Size: 42,6cm x 24cm (16.77" x 9.45") - Nominal: ~22" - 16:9 ratio - Resolution: 1920x1080 - DPI=102.63 
                // ScaleFactor 150%  Size: 35,53cm x 20cm (13.98" x 7.87") - Nominal: 13.6" - 16:9 ratio - Resolution: 1366x768 - DPI=100.4
                var sizeF = this.GetDPISize();
                // The width is taken as the horizontal DPI, and anything above 120 counts as high
                // DPI. At 144 DPI the control is scaled by 1.5 and gets a 9 pt font, 24 px model
                // images and 32x32 toolbar images. At 96 DPI nothing is scaled and an 8 pt font is
                // used.
                this.IsHighDPIMode = sizeF.Width > 120;
                this.CurrentDPI = sizeF.Width;
                // 
                // We have the Edgebar now being DPI aware, by choice we don't now scale anything, since that is the
                // preferred way by MS in new systems that support it. But there are some old monitors/systems with
                // bigger panels (low res) that still need a slight upscale of fonts and management size.
                //
                if (this.IsHighDPIMode)
                {
                    // Each axis is scaled against the 96 DPI baseline. For example, 120x120 would
                    // give 1.25, but that value stays on the non-scaling branch because the test
                    // is strictly greater than 120.
                    SizeF factor = new SizeF(sizeF.Width / 96, sizeF.Height / 96);
                    this.Font = new Font(SystemFonts.DefaultFont.FontFamily, 9, FontStyle.Regular);
                    this.Scale(factor);
                    this.MainImageList.ResizeImageList(24);
                    this.toolStrip1.ImageScalingSize = new Size(32, 32);
                }
                else
                    this.Font = new Font(SystemFonts.DefaultFont.FontFamily, 8, FontStyle.Regular);
                (this.tsiSwitchLicense.DropDown as ToolStripDropDownMenu).ShowImageMargin = false;
                (this.tsiSwitchLicense.DropDown as ToolStripDropDownMenu).ShowCheckMargin = true;
                // The license submenu shows a check margin instead of an image margin, so the tick
                // that TsbSettings_DropDownOpening sets on the active tier is visible.
                base.Invalidate();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(this.Window, ex); }
        }

        /// <summary>
        /// Called as edgebar get focus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_PageGotFocus(object sender, EventArgs e)
        {
        }

        /// <summary>
        /// Called as edgebar losts focus
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_PageLostFocus(object sender, EventArgs e)
        {
            // Leaving the panel clears the graphics highlight. ClearHighlight swallows any COM
            // error, so this handler never throws.
            ClearHighlight(); // also this is done elsewhere
        }

        /// <summary>
        /// Called upon SE window theme change (light/white/dark/black), note that it differs from document shading color
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_ThemeChanged(object sender, ThemeChangedEventArgs e)
        {
            try
            {
                // Ignored until _PageSelected has finished setup and while the add-in is inactive,
                // because Settings and _Pages may not be ready yet.
                if (!_addinInitialized)
                    return;
                if (!AddInActive)
                    return;
                ThemeChangedDebugMessage(e.fromTheme, e.toTheme);
                // Theme numbers 0, 1 and 2 map to white, dark gray and black. Any other number
                // keeps the stored theme but still schedules the refresh below.
                switch (e.toTheme)
                {
                    case 0: Settings.SetTheme(SE_Theme.Office_2016_White); break;
                    case 1: Settings.SetTheme(SE_Theme.Office_2016_Dark_Gray); break;
                    case 2: Settings.SetTheme(SE_Theme.Office_2016_Black); break;
                }

                // Solid Edge bug SE issues a theme changed even if I'm about to up it using SetGlobal
                // let's delay and do anything only if the current theme is stable
                Task.Delay(new TimeSpan(0, 0, 0, 0, 500))
                    .ContinueWith((o) =>
                    {
                        // The continuation runs 500 ms later on a thread-pool thread, which must
                        // not touch controls. BeginInvoke therefore posts _ThemeChanged back to
                        // the UI thread.
                        base.BeginInvoke(new MethodInvoker(this._ThemeChanged));
                    });
            }
            catch { }
        }

        private void _ThemeChanged()
        {
            try
            {
                // By the time the delayed call arrives, the panel may be unloading or locked by an
                // add-in operation, so both states are checked again here.
                if (IsEdgeBarPageUnloading)
                    return;
                if (LockEvents)
                    return;
                // The shared Const header colors are updated first, then every page gets
                // ThemeChange, then the toolbar and this control repaint.
                SetupThemeColors();
                _Pages.ThemeChange();
                toolStrip1.Invalidate();
                this.Refresh();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        /// <summary>
        /// Called when edgebar page gets selected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_PageSelected(object sender, EventArgs e)
        {
            try
            {
                if (IsEdgeBarPageUnloading)
                    return;
                if (LockEvents)
                    return;
                // The flag is set at once, before any deferred work, so an unselect that follows
                // quickly is not dropped by the guard in PageUnSelected.
                _pageIsSelected = true;
                // The first selection waits 500 ms before it posts setup to the UI thread. Later
                // selections post _PageSelected immediately, and that path only restores the
                // backed-up highlight.
                if (!_pageInitialized)
                {
                    Task.Delay(new TimeSpan(0, 0, 0, 0, 500))
                        .ContinueWith((o) =>
                        {
                            base.BeginInvoke(new MethodInvoker(this._PageSelected));
                        });
                    return;
                }
                // Some stuff need to be done in GUI thread (10-07-2025 not sure why anymore)
                base.BeginInvoke(new MethodInvoker(this._PageSelected));
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void _PageSelected()
        {
            LogDebug("MyEdgeBarControl: PageSelected event.");

            // Internal messages to the application should be blocked
            IsUserInterfaceRendering = true;

            try
            {
                // IsUserInterfaceRendering stays true for this whole body and is reset in finally.
                // EdgeBarDispose checks it and pumps messages once if disposal arrives during
                // setup.
                if (_pageInitialized)
                { 
                    //Refresh the old highlight
                    RestoreHighLight();
                    return;
                }
                // The flag is set before the slow steps, so a second selection that arrives during
                // setup takes the restore path instead of initializing twice.
                _pageInitialized = true;

                // THIS BELOW SHOULD AVOID THE QUICKHLP PROBLEM
                // some version of SE rise a random exception in component (2531887)
                // https://support.sw.siemens.com/en-US/product/2531887/post/2929149/znutb47hY3daNUcxtaTdDw
                SolidEdgeUtil.WaitForIdleWithTimeout(_seApp, 3000);
                UIUtil.FixRegisterTextboxEdit();  // Trick to MaskEdBox supported on SE10
                // InitializeLicense, called inside InitEnvironment, overwrites this preset with
                // the tier it actually obtains.
                if (IsBasicLicenseTokenAvailable())
                {
                    this.AddinLicense = ELicenseType.basic; // needed before LoadPages
                }
                InitEnvironment(); // never denied
                // Each long step is followed by an unloading check, so closing the document during
                // setup stops before disposed controls are touched.
                if (IsEdgeBarPageUnloading)
                    return;
                LoadPages();
                if (IsEdgeBarPageUnloading)
                    return;

                // An unlicensed session still builds the pages but disables them and shows the
                // _license_error text from InitializeLicense. A licensed session goes on to load
                // the model and pick a start page inside EnableDisableAddin.
                if (AddinLicense == ELicenseType.unlicensed)
                {
                    this.EnableDisableAddin(false, _license_error);
                    this.Enabled = false;   // Needed to give a visual warning that it is disabled
                }
                else
                {
                    this.EnableDisableAddin(true, "");
                    this.Enabled = true;
                }

                // Finalize for UI initializations
                _addinInitialized = true;

                // When loading the control in the Edge-bar we have already other opportunities to show a message from the Control class.
                if (!string.IsNullOrEmpty(_rule_loading_error))
                {
                    // A storage read failure recorded by LoadDataModelFromStorage sends the user
                    // straight to the player page with SHOW_RULE_ERROR. LastRuleLoadingError turns
                    // that error into a CompilerResult.
                    SwitchToPlayerPage("SHOW_RULE_ERROR");
                }
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
            finally { IsUserInterfaceRendering = false; }
        }

        /// <summary>
        /// Called when edgebar page gets unselected
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_PageUnSelected(object sender, EventArgs e)
        {
            try
            {
                // if you instruct Solid Edge to not load the EdgeBar (check it off the ribbon bar) it will
                // create the control but will not dispose it. But it will still receive this event and it
                // could lead in really annoying situations. As you close the assembly and see a control with
                // focus still hanging out... it could be annoying
                if (IsEdgeBarPageUnloading)
                    return;
                // LockEvents is set while the add-in itself saves or exports the document, so
                // unselects caused by that work are ignored.
                if (LockEvents)
                    return;
                if (!_pageIsSelected)
                    return; // Solid Edge has a strange way to dispose UI-Components which seems to loop... Let's inhibit it
                // Clearing the flag before posting makes any repeat unselect a no-op until
                // PageSelected sets it again.
                _pageIsSelected = false;
                // We delay the un-selection because this edgebar is unconventional, UI should remain
                // when the edgebar control is dismissed, this way it could (i) restore the "page" when re-selected
                base.BeginInvoke(new MethodInvoker(_PageUnSelected));
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void _PageUnSelected()
        {
            LogDebug("MyEdgeBarControl: PageUnselected event.");
            // The current highlight is copied to _highlightSetBackup and then cleared.
            // RestoreHighLight redraws it the next time _PageSelected runs on an initialized page.
            try
            {
                // Solid does not unload the control, it does not actually close it... it lets it like a vestigial process
                if (AddInActive)
                {
                    // On some (rare) situation in the aftermath of an error Solid Edge simply STOP talking to this active control and rationally crash
                    // we *HAVE* to do a check here...
                    BackupHighLight();
                    ClearHighlight();
                }
            }
            catch (Exception) { }
            finally
            {
                // Runs after every unselect, whether or not the highlight step failed.
                GarbageCollect();
            }
        }

        /// <summary>
        /// Create all wizard pages
        /// </summary>
        private void LoadPages()
        {
            try
            {
                // Force page layout update ASAP
                this.Update();
                // Layout stays suspended while pages are created and is resumed in finally, which
                // also covers the early unloading returns.
                this.WizardPageContainer.Update();
                this.SuspendLayout();
                if (IsEdgeBarPageUnloading)
                    return;
                // This first value follows the license alone. _PageSelected sets Enabled again
                // after EnableDisableAddin.
                this.Enabled = (this.AddinLicense != ELicenseType.unlicensed);
                toolStrip1.Renderer = new UIUtil.ToolStripRendererEx(Color.Transparent);
                // All five step buttons share one handler, which switches to the page named by the
                // button's Tag.
                tsbStep1.CheckedChanged += new EventHandler(ToolStripButtonStepN_CheckedChanged);
                tsbStep2.CheckedChanged += new EventHandler(ToolStripButtonStepN_CheckedChanged);
                tsbStep3.CheckedChanged += new EventHandler(ToolStripButtonStepN_CheckedChanged);
                tsbStep4.CheckedChanged += new EventHandler(ToolStripButtonStepN_CheckedChanged);
                tsbStep5.CheckedChanged += new EventHandler(ToolStripButtonStepN_CheckedChanged);
                toolStripTextBoxSearch.KeyDown += new KeyEventHandler(ToolStripTextBoxSearch_KeyDown);

                // The registration order makes PAGE_ASM page number 1, which EnableDisableAddin
                // relies on when it casts GetPage(1) to ucPageAssembly. The page keys must match
                // the step buttons' Tag values and the keys in GetBaseImageNameForStep.
                _Pages = new WizardManager<MyEdgeBarControl>(WizardPageContainer, this);
                if (IsEdgeBarPageUnloading)
                    return;
                _Pages.AddPage(new ucPageAssembly(), "PAGE_ASM");
                _Pages.AddPage(new ucPageInputs(), "PAGE_INPUTS");
                _Pages.AddPage(new ucPageRules(), "PAGE_RULES");
                _Pages.AddPage(new ucPageModels(), "PAGE_MODELS");
                _Pages.AddPage(new ucPagePlayer(), "PAGE_PLAYER");
                // Entering a page puts that page's description into the Solid Edge status bar,
                // through Pages_EnterPage.
                _Pages.EnterPage += new EventHandler<WizardManagerEventArgs<MyEdgeBarControl>>(Pages_EnterPage);
            }
            catch ( Exception ex )
            {
                // During unloading the exception is dropped, because the window it would be shown
                // against may already be gone.
                if (IsEdgeBarPageUnloading)
                    return;
                UIUtil.ShowExceptionDialog(this.Window, ex);
            }
            finally
            {
                this.ResumeLayout();
            }
        }

        /// <summary>
        /// *FACADE* Init via worker document and reference occurrence
        /// may be either a PART OR AN ASSEMBLY
        /// </summary>
        /// <param name="doc"></param>
        public void InitByDoc(SolidEdgeDocument doc)
        {
            try
            {
                if (doc == null)
                    throw new System.ArgumentNullException();
                // A part document leaves _asmDoc null, so MasterBasePath falls back to the
                // document's own folder. For an assembly it comes from the cached AsmPath.
                _asmDoc = doc as AssemblyDocument;
                _seApp = doc.Application;
                MasterBasePath = (_asmDoc != null) ? this.AsmPath : Path.GetDirectoryName(doc.FullName.StripNonPrintableCharacters());
                InitByPage();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(this.Window, ex); }
        }

        /// <summary>
        /// *FACADE* Init via Highjacking From UIAddin connected to a special Wrappered Part/Asm
        /// may be either a PART OR AN ASSEMBLY
        /// </summary>
        public void InitByPage()
        {
            try
            {
                // Runs at most once, because _addinInitialized stays set after the first success.
                // Unlike the page-selected path, it does not create a missing model and does not
                // build any pages.
                if (_addinInitialized)
                    return;
                InitEnvironment();
                LoadDataModelFromStorage(false);
                _addinInitialized = true;
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(this.Window, ex); }
        }

        /// <summary>
        /// Safely initialize this edgebar for a single _workerMode use
        /// </summary>
        /// <param name="basePath"></param>
        /// <param name="outErrors"></param>
        public bool InitAsWorker(string basePath, AssemblyDocument asm, Occurrence occ, out string outErrors)
        {
            outErrors = string.Empty;

            // The occurrence is required because the model is read by its file name. The assembly
            // may be null, in which case the application is taken from the occurrence.
            if (occ == null)
            {
                outErrors = @"InitAsWorker: Missing occurrence";
                return false;
            }
            MasterBasePath = basePath; // it could be different from AssemblyDoc.FullName.Path
            _asmDoc = asm;
            _asmOcc = occ;
            _seApp = (asm != null) ? asm.Application : occ.Application;
            // The cached path and file name are filled while _asmDoc is set. With a null assembly,
            // they are left empty.
            if (_asmDoc != null)
            {
                _ = AsmPath;
                _ = AsmFile;
            }
            // InitEnvironment replaces _data with an empty model, so it must run before the stored
            // model is read below.
            InitEnvironment();

            //
            // initialize application data-model
            //
            _data = StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", occ.OccurrenceFileName);
            // A null model ends worker setup with an error and leaves _addinInitialized and
            // _workerMode false.
            if (_data == null)
            {
                outErrors = "Cannot load datamodel from storage.";
                return false;
            }

            // First occurrence must be in a special writable name
            var ocinfo = _data.GetModelByKey("$MAINASMKEY$");
            // Only the Refkey of the entry found under $MAINASMKEY$ changes. A model without such
            // an entry is left as it is.
            if (ocinfo != null)
            {
                ocinfo.Refkey = "$MAINOCCKEY$";
            }

            // Some fixups in case of data-model loaded from disk
            if (_data.DraftModels == null) _data.DraftModels = new List<GardeFen.DesignConfigAddin.ModelInfo>();

            // Ids are filled and breakpoints are removed before the sync, so the run starts with
            // no breakpoints taken from the stored rules.
            _data.AssignMissingIDS();
            _data.RemoveAllBreakpoints();
            var statusOk = UpdateDataModel(out var updateWarnings);
            // A failed sync passes its text back through outErrors and leaves the control outside
            // worker mode.
            if (!statusOk)
            {
                outErrors = updateWarnings;
                return false;
            }
            _addinInitialized = true;
            _workerMode = true;     // considered done
            return true;
        }

        /// <summary>
        /// Initialize the environment for DesignConfig addon
        /// </summary>
        private void InitEnvironment ()
        {
            try
            {
                // aggregates
                if (_appSettings == null)
                    _appSettings = new AppSettings();
                // Settings are created once and then kept. _data, by contrast, is replaced with a
                // new empty model on every call, so previously loaded rules are dropped until the
                // next load.
                if (_actionManager != null)
                    _actionManager.InitializeAllActions( this );
                // data
                _data = new DataModel();
                // License, language and preferences follow in that order, each behind an unloading
                // check. Preferences read _asmDoc and _seApp, so they assume both are bound.
                if (IsEdgeBarPageUnloading)
                    return;
                //
                InitializeLicense();
                if (IsEdgeBarPageUnloading)
                    return;
                //
                InitializeLanguage();
                if (IsEdgeBarPageUnloading)
                    return;
                //
                InitializePreferences();
            }
            catch (Exception ex)
            {
                if (IsEdgeBarPageUnloading)
                    return;
                UIUtil.ShowExceptionDialog(Window, ex);
            }
            finally
            {
            }
        }

        /// <summary>
        /// Uses the Solid Edge user language id by default. When LanguageOverride is set, the
        /// locale of the language chosen in settings replaces it. A missing or non-numeric
        /// parameter leaves id 0. It then retranslates this control and, only if it has been
        /// created, the compiler.
        /// </summary>
        public void InitializeLanguage()
        {
            var seappLangID = 0;
            object parm = null;
            // The value comes back through a ref object and is parsed from its string form, so any
            // boxed numeric type works.
            _seApp.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID, ref parm);
            if (parm != null)
                int.TryParse(parm.ToString(), out seappLangID );
            if ( _appSettings.LanguageOverride )
            {
                seappLangID = LanguageManager.GetLocaleIdFromEnum( _appSettings.LanguageSelected );
            }
            LanguageManager.SwitchLanguage(seappLangID, _appSettings.LanguageDebug, _appSettings.LanguageToken);
            Translate();
            if (_compiler != null)
            {
                _compiler.Translate();
            }
        }

        public void InitializePreferences()
        {
            InitializeTheme();

            // Solid edge doc is bilateral referenced, settigns must be applied as UOM changes
            UnitOfMeasureLengthReadoutConstants curLen = UnitOfMeasureLengthReadoutConstants.seLengthMillimeter;
            UnitOfMeasureAngleReadoutConstants curAngle = UnitOfMeasureAngleReadoutConstants.seAngleDegree;
            try
            {
                // Items 1 and 2 of UnitsOfMeasure are read as the length and angle readouts. Any
                // failure keeps the defaults of millimeters and degrees.
                var objLen = (SolidEdge.Framework.Interop.UnitOfMeasure)_asmDoc.UnitsOfMeasure.Item(1);
                curLen = (UnitOfMeasureLengthReadoutConstants)objLen.Units;
                var objAngle = (SolidEdge.Framework.Interop.UnitOfMeasure)_asmDoc.UnitsOfMeasure.Item(2);
                curAngle = (UnitOfMeasureAngleReadoutConstants)objAngle.Units;
            }
            catch (Exception) {}

            // Only meter, centimeter and inch are mapped explicitly. Every other length readout
            // falls back to millimeters.
            switch (curLen)
            {
                case UnitOfMeasureLengthReadoutConstants.seLengthMeter:
                    Settings.SetUOMLength(SE_UOM_Length.Meters);    break;
                case UnitOfMeasureLengthReadoutConstants.seLengthCentimeter:
                    Settings.SetUOMLength(SE_UOM_Length.Centimeters);    break;
                case UnitOfMeasureLengthReadoutConstants.seLengthInch:
                    Settings.SetUOMLength(SE_UOM_Length.Inches);    break;
                default:
                    Settings.SetUOMLength(SE_UOM_Length.Millimeters);    break;
            }
            // The angle is matched on its raw integer value: 0 selects Radiants, and every other
            // value selects Degrees.
            switch ( (int)curAngle )
            {
                case 0:
                    Settings.SetUOMAngle(SE_UOM_Angle.Radiants);    break;
                default:
                    Settings.SetUOMAngle(SE_UOM_Angle.Degrees);     break;
            }
        }

        /// <summary>
        /// The application's color scheme is handed to Settings.SetTheme as text. When the
        /// application returns nothing, the previous theme stays, but the colors are still
        /// reapplied.
        /// </summary>
        public void InitializeTheme()
        {
            object parm = null;
            _seApp.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalApplicationColorScheme, ref parm);
            if (parm != null)
            {
                Settings.SetTheme(parm.ToString());
            }
            SetupThemeColors();
        }

        public void SetupThemeColors()
        {
            // The header colors live in shared Const fields, so every reader of them switches
            // theme at the same time. The two image buttons are re-tinted with the dark-theme
            // brighten factor.
            if ( Settings.IsDarkTheme )
            {
                Const.Header_Background_Color = Const.Header_Background_Color_DarkTheme;
                Const.Header_Foreground_Color = Const.Header_Foreground_Color_DarkTheme;
            }
            else
            {
                Const.Header_Background_Color = Const.Header_Background_Color_WhiteTheme;
                Const.Header_Foreground_Color = Const.Header_Foreground_Color_WhiteTheme;
            }
            this.tsbPackAndGo.AdjustImageByTheme(Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme);
            this.tsbSubConfig.AdjustImageByTheme(Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme);
        }

        /// <summary>
        /// Create on demand the compiler as member variable
        /// </summary>
        /// <returns></returns>
        private ExpressCompiler GetCompilerService()
        {
            // Created on first use of the Compiler property, with this control's watcher options
            // set and its texts translated. InitializeLanguage retranslates it only after it
            // exists. EdgeBarDispose saves its watcher options and disposes it.
            if (_compiler != null)
                return _compiler;
            _compiler = new ExpressCompiler(this);
            _compiler.SetVarWatcherOptions(this);
            _compiler.Translate();
            return _compiler;
        }

        #endregion

        #region Document event handling

        /// <summary>
        /// Called whenever the document is being saved. We need to update our custom saved tag
        /// </summary>
        public void OnBeforeDocumentSaveEvent(SolidEdgeDocument doc)
        {
            try
            {
                // Saves started by the add-in run with LockEvents set and are skipped here.
                if (this.LockEvents)
                    return;
                // Only saves of the bound assembly are handled, compared by reference, and only
                // while the add-in is active.
                if (this.AddInActive && (object)doc == (object)_asmDoc)
                {
                    try
                    {
                        // Pages first flush their edits into the model. A page failure is ignored,
                        // so the model is still stored.
                        if (_Pages != null)
                            this._Pages.BeforeSave();
                    }
                    catch { }
                    // A non-empty model is stored and the document is tagged with the add-in
                    // version. An empty model clears both, unless the stored rules could not be
                    // read, so other code that looks for the tag finds only assemblies that really
                    // carry rules.
                    if (!_data.IsEmpty())
                    {
                        SaveDataModelToStorage();
                        doc.SetCustomProperty(Const.Prop_SEDC, GetSEDCVersion().ToString());      // to spot SE Design Config enabled assemblies
                    }
                    else if (string.IsNullOrEmpty(_rule_loading_error))
                    {
                        DeleteDataModelInStorage();
                        doc.DelCustomProperty(Const.Prop_SEDC);
                    }
                }
            }
            catch (Exception ex)
            {
                // Errors are shown only while the panel is selected. A save made while the panel
                // is hidden fails silently.
                if (_pageIsSelected)
                    UIUtil.ShowExceptionDialog(this.Window, ex);
            }
        }
        #endregion

        #region Helpers
        void Pages_EnterPage(object sender, WizardManagerEventArgs<MyEdgeBarControl> e)
        {
            if (_seApp != null) _seApp.StatusBar = e.TargetPageDescription;
        }


        /// <summary>
        /// Turns the add-in on or off for the bound assembly. The disable reason is shown in the
        /// status bar and on page 1.
        /// </summary>
        private void EnableDisableAddin(bool enabled, string EdgeBarDisableStatus)
        {
            try
            {
                if (IsEdgeBarPageUnloading)
                    return;
                // AddInActive is set first, because the page switches and UpdateTabUI below both
                // read it.
                AddInActive = enabled;
                this.SuspendLayout();
                if (enabled)
                {
                    // The stored model is loaded without being created, marked active and given
                    // missing ids. UpdateDataModel then syncs it against the assembly.
                    LoadDataModelFromStorage(false);
                    if (IsEdgeBarPageUnloading)
                        return;
                    Data.Activated = true;
                    _data.AssignMissingIDS();
                    if (UpgradeDataModel(out var upgradeWarnings))
                    {
                        if (!string.IsNullOrEmpty(upgradeWarnings))
                            SetSolidEdgeStatusBarMessage(upgradeWarnings, 5);
                    }
                    var instanceAndPartSync = UpdateDataModel(out var updateWarnings);
                    // The player page is chosen only when three things hold: settings ask for it
                    // or the assembly is read-only, the model allows starting there, and the sync
                    // succeeded. Otherwise page 1 is shown. For example, a read-only assembly
                    // whose sync reports errors opens on page 1 and shows those errors in the
                    // status bar.
                    if ((Settings.StartWithPlayer || _asmDoc.IsReadOnly()) && Data.CanStartWithPlayer() && instanceAndPartSync)
                    {
                        LogDebug("Switching to player.", 2);
                        _Pages.SwitchToPage("PAGE_PLAYER");
                    }
                    else
                    {
                        LogDebug("Switching to first page.", 2);
                        // When a later page was showing, page 1 is reloaded after the switch. When
                        // page 1 was already current, it is not reloaded.
                        bool backrefresh = _Pages.Current > 1;
                        _Pages.SwitchToPage(1);
                        if (backrefresh)
                        {
                            _Pages.GetPage(1).OnReloadPage();
                        }
                    }
                    // Warnings reach the status bar only after the 5 second delay in
                    // SetSolidEdgeStatusBarMessage.
                    if (!string.IsNullOrEmpty(updateWarnings))
                        SetSolidEdgeStatusBarMessage(updateWarnings, 5);
                }
                else
                {
                    LogDebug("DisableAddin", 2);
                    // The model is marked inactive, page 1 is cleared, and the reason goes both to
                    // the status bar and to page 1's error area.
                    Data.Activated = false;
                    _Pages.SwitchToPage(1);
                    _Pages.GetPage(1).OnClearPage();
                    _seApp.StatusBar = EdgeBarDisableStatus;
                    var p = (ucPageAssembly)_Pages.GetPage(1);
                    p.SetUIErrorMsg(EdgeBarDisableStatus);
                }
                // Runs on both branches, so the toolbar always reflects the new AddInActive value.
                UpdateTabUI();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
            finally { this.ResumeLayout(); }
        }

        /// <summary>
        /// Marshals to the control's thread. RESTART_PAGE also reloads the player page after the
        /// switch. Every option string is passed on to the page unchanged.
        /// </summary>
        public void SwitchToPlayerPage(string options)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                _Pages.SwitchToPage("PAGE_PLAYER", options);
                var page = (ucPagePlayer)_Pages.GetPage("PAGE_PLAYER");
                if (options == "RESTART_PAGE")
                    page.OnReloadPage();
                UpdateTabUI();
            });
        }
        public void SwitchToModelsPage(string options)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                // Before LoadPages has run there is no wizard yet, and the request is dropped.
                if (_Pages == null)
                    return;
                _Pages.SwitchToPage("PAGE_MODELS", options);
                UpdateTabUI();
            });
        }

        /// <summary>
        /// Forwards an event name and argument to the models page on the UI thread, and does
        /// nothing before the pages exist. SignalToRulesPage does the same for the rules page.
        /// </summary>
        public void SignalToModelsPage(string eventName, string eventArg)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                if (_Pages == null)
                    return;
                var page = (ucPageModels)_Pages.GetPage("PAGE_MODELS");
                page.OnNotifyPage(eventName, eventArg);
            });
        }

        public void SignalToRulesPage(string eventName, string eventArg)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                if (_Pages == null)
                    return;
                var page = (ucPageRules)_Pages.GetPage("PAGE_RULES");
                page.OnNotifyPage(eventName, eventArg);
            });
        }

        //Write data to storage... we will write it back to the document
        public void SaveDataModelToStorage()
        {
            LogDebug("SaveDataModeFromStorage() called.", 2);

            // Save the data class using its internal type
            try
            {
                // Writes the model under the DesignConfig key into the bound assembly. Errors are
                // logged and rethrown, so OnBeforeDocumentSaveEvent reports them and never reaches
                // the tagging step.
                StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, _data);
            }
            catch (Exception e)
            {
                SystemUtil.Debug("SaveDataModelToStorage", e);
                throw;
            }
        }

        /// <summary>
        /// Load the storage data on this document of shared_identifier
        /// </summary>
        public void LoadDataModelFromStorage(bool createIfMissing)
        {
            LogDebug("LoadDataModeFromStorage() called.", 2);
            // The error text is reset on every load. A failed load keeps the previous _data and
            // records the message, and that recorded message stops the next save from deleting the
            // stored rules.
            _rule_loading_error = "";
            // Get the data, this call will retrieve this class
            // using the type string.
            try
            {
                // With createIfMissing false, a missing model returns null, and the current _data
                // is kept, such as the empty model from InitEnvironment.
                DataModel model = StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, createIfMissing);
                if (model != null)
                    _data = model;
                if (_data != null && _data.DraftModels == null) _data.DraftModels = new List<GardeFen.DesignConfigAddin.ModelInfo>();      // Don't break compatibility
            }
            catch (Exception e)
            {
                SystemUtil.Debug("LoadDataModelFromStorage", e);
                _rule_loading_error = e.Message;
            }
        }

        /// <summary>
        /// Delete the storage data on this document of shared_identifier
        /// </summary>
        public void DeleteDataModelInStorage()
        {
            LogDebug("DeleteDataModeInStorage() called.", 2);

            //To delete the data just call this custom delete function
            //it will take care of removing the data from the document
            try
            {
                // Storing null under the key removes the stored model. Failures are only logged,
                // so OnBeforeDocumentSaveEvent still goes on to remove the document tag.
                StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, null);
            }
            catch ( Exception e ) { SystemUtil.Debug("DeleteDataModelInStorage", e); }
        }
        #endregion

        #region Highlighting and Selection

        /// <summary>
        /// Safe access to application color
        /// </summary>
        private int HighlightColor
        {
            get
            {
                // The application's selection color is read on first use and cached in
                // _highlightColor for the life of the control.
                if (!_highlightColor.HasValue)
                {
                    object obj = null;
                    this._seApp.GetGlobalParameter( ApplicationGlobalConstants.seApplicationGlobalColorSelected, ref obj);
                    _highlightColor = (int)obj;
                }
                return _highlightColor.Value;
            }
        }

        /// <summary>
        /// Safely backup the current highlight set
        /// </summary>
        private void BackupHighLight()
        {
            try
            {
                // Every call starts a new backup list, so a missing or empty set produces an empty
                // backup, which RestoreHighLight then ignores. The COM collection is read with
                // 1-based indexes.
                _highlightSetBackup = new List<object>();
                if (_hlSet != null && _hlSet.Count > 0)
                {
                    for( int i = 1; i <= _hlSet.Count; i++ )
                    {
                        _highlightSetBackup.Add(_hlSet.Item(i));
                    }
                }
            }
            catch (Exception ex) { UIUtil.ShowExceptionDialog(this.Window, ex); }
        }

        /// <summary>
        /// Restore highlight from backup list
        /// </summary>
        private void RestoreHighLight()
        {
            try
            {
                // The highlight is cleared once, and then every saved item is added with
                // clearPreviousSelections false, so all of them are drawn together.
                if (_hlSet != null && _highlightSetBackup != null && _highlightSetBackup.Count() > 0)
                {
                    ClearHighlight();
                    foreach (var o in _highlightSetBackup)
                    {
                        this.Highlight(o, false);
                    }
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Highlight an object
        /// </summary>
        /// <param name="obj"></param>
        public void Highlight(object obj)
        {
            Highlight(obj, true);
        }

        /// <summary>
        /// Highlight an object
        /// </summary>
        /// <param name="obj"></param>
        public void Highlight(object obj, bool clearPreviousSelections)
        {
            // Dispatches on the object type. ModelInfo and OccurrenceInfo go through their keys to
            // Highlight(string, bool). An assembly document highlights each of its top-level
            // occurrences. A SubOccurrence is added by its Reference. Anything else is tried
            // directly.
            if (clearPreviousSelections)
            {
                ClearHighlight();
            }

            if (obj == null)
                return;
            // Objects of type variable are never highlighted.
            if (obj is variable)
                return;

            // The set is created on the document the first time it is needed and reused
            // afterwards. RemoveHighlight deletes and releases it, and the next call then creates
            // a new one.
            if (_hlSet == null)     // Just to show the color
                _hlSet = _asmDoc.HighlightSets.Add();

            var minfo = obj as ModelInfo;
            if (minfo != null)
            {
                // The key path calls back into this method with the resolved COM object, so color
                // and Draw are applied in that inner call.
                Highlight(minfo.Refkey, false);
            }
            else
            {
                var occinfo = obj as OccurrenceInfo;
                if (occinfo != null)
                {
                    Highlight(occinfo.ModelKey, false);
                }
                else
                {
                    var asm = obj as AssemblyDocument;
                    if (asm != null)
                    {
                        // A whole assembly replaces the current highlight, even when the caller
                        // asked to keep previous selections.
                        ClearHighlight();
                        foreach (Occurrence o in asm.Occurrences)
                        {
                            _hlSet.AddItem(o);
                        }
                    }
                    else
                    {
                        var sub = obj as SubOccurrence;
                        if (sub != null)
                        {
                            _hlSet.AddItem(sub.Reference);
                        }
                        else
                        {
                            // An object the set rejects is only logged, and the set is still
                            // recolored and redrawn below.
                            try
                            {
                                _hlSet.AddItem(obj);
                            }
                            catch (Exception ex) { SystemUtil.Debug("Highlight/AddItem", ex); }
                        }                        
                    }
                    // Color is applied before Draw on every addition, using the cached application
                    // selection color.
                    _hlSet.Color = this.HighlightColor;
                    _hlSet.Draw();
                }
            }
        }

        /// <summary>
        /// Highlight through Moniker, Model Info, 
        /// </summary>
        /// <param name="modelInfo"></param>
        public void Highlight(ModelInfo modelInfo)
        {
            Highlight(modelInfo, true);
        }

        /// <summary>
        /// Highlight a Solid Edge object model from ModelInfo, or from OccurrenceInfo
        /// </summary>
        /// <param name="obj"></param>
        public void Highlight(ModelInfo modelInfo, object obj)
        {
            // A null object clears the highlight. A Dimension whose model resolves to an
            // occurrence is first wrapped in a Reference through that occurrence, so the highlight
            // is drawn in the assembly's context.
            if (obj == null)
            {
                ClearHighlight();
                return;
            }
            // modelInfo is dereferenced here, so it must not be null when obj is non-null.
            var objassm = KeyContext.GetMainDocOrOccurrenceFromBase64Key(modelInfo.Refkey, modelInfo.Name);
            if (obj is Dimension && objassm is Occurrence)
                obj = AsmDoc.CreateReference((Occurrence)objassm, obj);
            this.Highlight(obj);
        }

        /// <summary>
        /// Highlight a model in the current assembly (wrapper for compaitibily)
        /// </summary>
        /// <param name="modelInfo"></param>
        public void Highlight(ModelInfo modelInfo, bool clearPreviousSelections)
        {
            try
            {
                // Any failure while highlighting is swallowed, so UI event callers never see an
                // exception from here.
                this.Highlight((object)modelInfo, clearPreviousSelections);
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Highlight a model in the current assembly
        /// </summary>
        /// <param name="modelKey"></param>
        public void Highlight(string refKey)
        {
            try
            {
                this.Highlight(refKey, true);
            }
            catch( Exception ) { }
        }

        /// <summary>
        /// Highlight a model in the current assembly
        /// </summary>
        /// <param name="modelKey"></param>
        public void Highlight(string refKey, bool clearPreviousSelections)
        {
            if (clearPreviousSelections)
                ClearHighlight();

            if (string.IsNullOrEmpty(refKey))
                return;

            // $MAINASMKEY$ stands for the top assembly and only clears the highlight.
            // $MISSINGFILEKEY$ and empty keys do nothing, not even a clear when
            // clearPreviousSelections is false.
            if (refKey == "$MAINASMKEY$")
            {
                ClearHighlight();
                return;
            }

            if (refKey == "$MISSINGFILEKEY$")
                return;

            object item = null;
            try
            {
                // The Base64 key is resolved through KeyContext. A lookup that throws or returns
                // null leaves the highlight as it was after the optional clear.
                item = this.KeyContext.GetAsmOrOccOrSuboccFromBase64Key(refKey);
            }
            catch (Exception) { }

            if (item == null)
                return;

            Highlight(item, clearPreviousSelections);
        }

        /// <summary>
        /// Clear all highlit elements in current doc
        /// </summary>
        public void ClearHighlight()
        {
            try
            {
                if (_hlSet != null)
                {
                    // Empties and redraws the set but keeps it. RemoveHighlight also deletes and
                    // releases it.
                    _hlSet.RemoveAll();
                    _hlSet.Draw();
                }
            }
            catch (Exception) { }
        }

        public void RemoveHighlight()
        {
            try
            {
                if (_hlSet != null)
                {
                    _hlSet.RemoveAll();
                    _hlSet.Draw();
                    _hlSet.Delete();
                }
            }
            finally
            {
                // The COM wrapper is released and the field cleared even when RemoveAll, Draw or
                // Delete throws. That exception still reaches the caller.
                if (_hlSet != null)
                {
                    Marshal.ReleaseComObject(_hlSet);
                    _hlSet = null;
                }
            }
        }

        public void AddToSelectSet(string refKey, bool clearPreviousSelections)
        {
            try
            {
                if (clearPreviousSelections)
                    ClearSelectSet();
                if (string.IsNullOrWhiteSpace(refKey))
                    return;
                // The key is resolved with an empty name and passed to the object overload, which
                // repeats the clear when clearPreviousSelections is true.
                var objassm = KeyContext.GetObjectFromBase64Key(refKey, "");
                if (objassm != null)
                    AddToSelectSet(objassm, clearPreviousSelections);
            }
            catch (Exception) { }
        }

        public void AddToSelectSet(ModelInfo modelInfo, bool clearPreviousSelections)
        {
            try
            {
                if (clearPreviousSelections)
                    ClearSelectSet();
                if (modelInfo == null)
                    return;
                AddToSelectSet(modelInfo.Refkey, clearPreviousSelections);
            }
            catch (Exception) { }
        }

        public void AddToSelectSet(object obj, bool clearPreviousSelections)
        {
            try
            {
                if (clearPreviousSelections)
                    ClearSelectSet();
                if (obj == null )
                    return;
                // The bound assembly itself is represented by an empty select set. Any other
                // object goes through SolidEdgeUtil.AddSelectSet.
                if (obj.Equals(_asmDoc))
                    _seApp.ActiveSelectSet.RemoveAll();
                else
                    SolidEdgeUtil.AddSelectSet(KeyContext, obj, true);
                // Refreshes on both paths, so the graphics window shows the new selection.
                _seApp.ActiveSelectSet.RefreshDisplay();
            }
            catch (Exception) { }
        }

        public void ClearSelectSet()
        {
            try
            {
                _seApp.ActiveSelectSet.RemoveAll();
                _seApp.ActiveSelectSet.RefreshDisplay();
            }
            catch (Exception) { }
        }

        #endregion

        #region Cursor Handling

        /// <summary>
        /// Called from another thread, each cursor method posts itself to the UI thread and returns
        /// at once, so the cursor changes only when the UI thread processes the message.
        /// </summary>
        public void CursorWait()
        {
            // InvokeRequired required compares the thread ID of the
            // calling thread to the thread ID of the creating thread.
            // If these threads are different, it returns true.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new MethodInvoker(CursorWait));
            }
            else this.Cursor = Cursors.WaitCursor;

        }

        public void CursorCross()
        {
            // InvokeRequired required compares the thread ID of the
            // calling thread to the thread ID of the creating thread.
            // If these threads are different, it returns true.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new MethodInvoker(CursorCross));
            }
            else this.Cursor = Cursors.Cross;

        }

        public void CursorNormal()
        {
            // InvokeRequired required compares the thread ID of the
            // calling thread to the thread ID of the creating thread.
            // If these threads are different, it returns true.
            if (this.InvokeRequired)
            {
                this.BeginInvoke(new MethodInvoker(CursorNormal));
            }
            else this.Cursor = Cursors.Default;
        }

        #endregion

        #region License Management

        /// <summary>
        /// Check Session License, returns true if any license has been successfully obtained
        /// This automatically set internal property AddinLicense to <>noLicense</>
        /// </summary>
        /// <returns></returns>
        private void InitializeLicense()
        {
            // Works in stages, and each stage can set unlicensed and store a reason in
            // _license_error. The stages are a checkout with fallback from the tier saved in
            // settings, an install date later than the clock, an expiration date, and the accepted
            // Solid Edge year list.
            RegistryKey key = null;
            try
            {
                int LicenseCode = 0;
                // The returned tier is the one actually obtained, which can be lower than
                // Settings.ActiveLicense. The code in LicenseCode is only logged.
                AddinLicense = AILicenseManager.SetActiveLicenseAutoFallback(Settings.ActiveLicense, out LicenseCode);
                if (AddinLicense == ELicenseType.unlicensed)
                {
                    _license_error = string.Format(CommonStrings.License_Unavailable, "Design Configurator");
                    SystemUtil.Debug("Unlicensed! (Code=" + LicenseCode.ToString() + ")");
                    return;
                }

                /* CHECK TIME TAMPERING */
                key = Microsoft.Win32.Registry.CurrentUser.OpenSubKey("SOFTWARE\\GardeFen\\Products\\DesignConfig", false);
                // The install date is read from the current user's registry as invariant
                // yyyy-MM-dd HH:mm:ss text. A missing key, a missing value or unparsable text
                // skips this check.
                if (key != null)
                {
                    object o = key.GetValue("InstallDate", null);
                    if (o != null)
                    {
                        string InstallDate = (string)o;
                        DateTime installTime;
                        if (DateTime.TryParseExact(InstallDate, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture,
                                            DateTimeStyles.None, out installTime))
                        {
                            if (installTime > DateTime.Now)
                            {
                                _license_error = "Design Configurator" + " license expired due to system date tampering.";
                                AddinLicense = ELicenseType.unlicensed;
                                return;
                            }
                        }
                    }
                }
                    
                /* CHECK FOR MANDATORY EXPIRATION ! */
                string expDate = String.Empty;
                if ( !string.IsNullOrEmpty(expDate))
                {
                    DateTime expirationDate = DateTime.ParseExact(expDate, "yyyy-MM-dd", CultureInfo.InvariantCulture);
                    if (DateTime.Now > expirationDate)
                    {
                        _license_error = string.Format(CommonStrings.License_Expired, "Design Configurator", expirationDate.ToString());
                        AddinLicense = ELicenseType.unlicensed;
                        return;
                    }
                }
                /* CHECK FOR MANDATORY SE YEAR COMPATIBILITY ! */
                string slic_opt = "2025,2026+";
                // The year check runs only when the list is set, a tier was obtained, and the
                // environment license override is below 1.
                if (!string.IsNullOrEmpty(slic_opt) && AddinLicense != ELicenseType.unlicensed && (int)AILicenseManager.GetEnvLicenseOverride() < 1)
                {
                    // Entries are comma-separated. A plain entry accepts exactly that year, and an
                    // entry ending in + accepts that year and any later one. For example, with
                    // entries A and B+, year A passes, every year from B on passes, and any other
                    // year unlicenses the session. A malformed entry makes Int32.Parse throw; the
                    // catch below reports it and leaves the tier already obtained.
                    string[] licOptimizeYears = slic_opt.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
                    int curYear = _seApp.SEYearVersion();
                    bool yearMismatch = true;
                    // The first matching entry ends the loop.
                    foreach (string yfmt in licOptimizeYears)
                    {
                        if (yfmt.EndsWith("+"))
                        {
                            if (Int32.Parse(yfmt.TrimEnd("+".ToCharArray())) <= curYear)
                            {
                                yearMismatch = false;
                                break;
                            }
                        }
                        else if (Int32.Parse(yfmt) == curYear)
                        {
                            yearMismatch = false;
                            break;
                        }
                    }
                    string vOpt = System.Environment.GetEnvironmentVariable("RD_DESIGNCONFIG_OPT");
                    if (!string.IsNullOrEmpty(vOpt) && vOpt.Contains("SEUNLOCK")) yearMismatch = false;
                    if (yearMismatch)
                    {
                        _license_error = string.Format(CommonStrings.License_Mismatch, "Design Configurator", slic_opt);
                        AddinLicense = ELicenseType.unlicensed;
                        return;
                    }
                }
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
            finally { if (key != null) key.Close(); }
        }

        private void ReleaseLicense()
        {
            try
            {
                // _eventLocked makes the CheckInLicense and CheckOutLicense handlers ignore events
                // raised by this change. It is cleared in finally.
                _eventLocked = true;
                if (AddinLicense == ELicenseType.unlicensed)
                    return;
                if (AddinLicense == ELicenseType.basic)
                    return;
                // Settings move to basic before the checkout is attempted.
                Settings.ActiveLicense = ELicenseType.basic;
                int licenseCode;
                bool status = AILicenseManager.SetActiveLicense(ELicenseType.basic, out licenseCode);
                if (!status)
                {
                    // A failure with a non-zero code shows the manager's own text for that code
                    // when there is one, and the generic license error otherwise. It then returns
                    // before anything is written. A failure with code 0 continues as if it had
                    // succeeded.
                    if (licenseCode != 0)
                    {
                        // Show license error popup in specific cases. Other error codes are 
                        // reported when the session is checked out meaning that they should
                        // not occur at this time.
                        string customMessage = AILicenseManager.GetLicenseErrorMessage(licenseCode);
                        if ( string.IsNullOrEmpty(customMessage) )
                        {
                            UIUtil.ShowLicenseError(Window, licenseCode);
                        }
                        else
                        {
                            UIUtil.ShowLicenseWarning(Window, customMessage);
                        }
                        return;
                    }
                }
                // Settings are persisted, InitializeLicense runs all checks again from the basic
                // setting, and the current page is told through OnLicenseChange.
                Settings.WriteToRegistry();
                this.InitializeLicense();
                OnLicenseChange();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
            finally { _eventLocked = false; }
        }

        private void SetLicense(ELicenseType lic)
        {
            try
            {
                _eventLocked = true;
                // Asking for the tier that is already active does nothing.
                if (AddinLicense == lic)
                    return;

                int licenseCode = 0;
                // On failure, the previous tier is checked out again so the license manager
                // matches AddinLicense, and no setting is written.
                bool status = AILicenseManager.SetActiveLicense(lic, out licenseCode);
                if (!status)
                {
                    // Show license error popup in specific cases. Other error codes are 
                    // reported when the session is checked out meaning that they should
                    // not occur at this time.
                    if (licenseCode != 0)
                    {
                        string customMessage = AILicenseManager.GetLicenseErrorMessage(licenseCode);
                        if (string.IsNullOrEmpty(customMessage))
                        {
                            UIUtil.ShowLicenseError(Window, licenseCode);
                        }
                        else
                        {
                            UIUtil.ShowLicenseWarning(Window, customMessage);
                        }
                    }
                    AILicenseManager.SetActiveLicense(AddinLicense, out licenseCode); // restore previous
                    return;
                }
                // The registry is written only when the tier stored in settings actually changes.
                if (Settings.ActiveLicense != lic)
                {
                    Settings.ActiveLicense = lic;
                    Settings.WriteToRegistry();
                }
                AddinLicense = lic;
                UpdateTabUI();
                OnLicenseChange();
            }
            catch (Exception ex) { UIUtil.ShowExceptionDialog(Window, ex); }
            finally { _eventLocked = false; }
        }
        #endregion

        #region License UI Updates
        private bool IsBasicLicenseTokenAvailable()
        {
            return AILicenseManager.IsLicenseTokenAvailable(ELicenseType.basic);
        }

        private void TsbSettings_DropDownOpening(object sender, EventArgs e)
        {
            // Each tier item is enabled only while a token for that tier is available, and the
            // advanced item is also hidden without one. Release is enabled only on standard or
            // advanced, and only when a basic token exists to fall back to. For example, standard
            // with no basic token available leaves Release disabled.
            this.tsiReleaseLicense.Enabled = false;
            this.tsiLicenseBasic.Enabled = AILicenseManager.IsLicenseTokenAvailable(ELicenseType.basic);
            this.tsiLicenseStandard.Enabled = AILicenseManager.IsLicenseTokenAvailable(ELicenseType.standard);
            this.tsiLicenseAdvanced.Enabled = AILicenseManager.IsLicenseTokenAvailable(ELicenseType.advanced);
            this.tsiLicenseAdvanced.Visible = tsiLicenseAdvanced.Enabled;
            this.tsiLicenseBasic.Checked = false;
            this.tsiLicenseStandard.Checked = false;
            this.tsiLicenseAdvanced.Checked = false;
            // Exactly one tier is checked. When unlicensed, none is.
            switch (AddinLicense)
            {
                case ELicenseType.basic:
                    this.tsiLicenseBasic.Checked = true;
                    this.tsiReleaseLicense.Enabled = false;
                    break;
                case ELicenseType.standard:
                    this.tsiLicenseStandard.Checked = true;
                    this.tsiReleaseLicense.Enabled = this.tsiLicenseBasic.Enabled;
                    break;
                case ELicenseType.advanced:
                    this.tsiLicenseAdvanced.Checked = true;
                    this.tsiReleaseLicense.Enabled = this.tsiLicenseBasic.Enabled;
                    break;
            }

        }

        private void TsiReleaseLicense_Click(object sender, EventArgs e)
        {
            ReleaseLicense();
        }

        private void TsiLicenseBasic_Click(object sender, EventArgs e)
        {
            SetLicense(ELicenseType.basic);
        }

        private void TsiLicenseStandard_Click(object sender, EventArgs e)
        {
            SetLicense(ELicenseType.standard);
        }

        private void TsiLicenseAdvanced_Click(object sender, EventArgs e)
        {
            SetLicense(ELicenseType.advanced);
        }

        private void MyEdgeBarControl_CheckInLicense(object sender, string e)
        {
            // Check-in of either named feature drops the session to basic through ReleaseLicense.
            // Other feature names are ignored.
            if (_eventLocked)
                return;
            try
            {
                switch (e)
                {
                    case "sedesignconfigadv":
                    case "sedesignconfigstd":
                        ReleaseLicense();
                        break;
                }
            }
            catch { }
        }

        private void MyEdgeBarControl_CheckOutLicense(object sender, string e)
        {
            // Check-out of a named feature switches to the matching tier. Other names are ignored,
            // and so are events raised while a license change is already in progress.
            if (_eventLocked)
                return;
            try
            {
                switch (e)
                {
                    case "sedesignconfigadv":
                        SetLicense(ELicenseType.advanced);
                        break;
                    case "sedesignconfigstd":
                        SetLicense(ELicenseType.standard);
                        break;
                }
            }
            catch { }
        }

        #endregion

        #region UI Updates

        /// <summary>
        /// Update selected page to the UI.
        /// </summary>
        private void UpdateTabUI()
        {
            // Brings the toolbar in line with AddInActive and the current page key. The step whose
            // Tag equals the current key is checked, the pages and the search box follow
            // AddInActive, and the step images are chosen by position.
            LogDebug("UpdateTabUI", 3);
            try
            {
                if (IsEdgeBarPageUnloading)
                    return;
                // While _eventLocked is set, the step CheckedChanged handler returns at once, so
                // setting Checked below does not switch pages again.
                _eventLocked = true;
                toolStrip1.SuspendLayout();
                toolStrip1.Enabled = this.AddInActive;
                if (!this.AddInActive)
                    this.toolStripTextBoxSearch.Text = "";
                // Every step is unchecked while the add-in is inactive.
                this.tsbStep1.Checked = this.AddInActive && (string)this.tsbStep1.Tag == this._Pages.CurrentKey;
                this.tsbStep2.Checked = this.AddInActive && (string)this.tsbStep2.Tag == this._Pages.CurrentKey;
                this.tsbStep3.Checked = this.AddInActive && (string)this.tsbStep3.Tag == this._Pages.CurrentKey;
                this.tsbStep4.Checked = this.AddInActive && (string)this.tsbStep4.Tag == this._Pages.CurrentKey;
                this.tsbStep5.Checked = this.AddInActive && (string)this.tsbStep5.Tag == this._Pages.CurrentKey;
                this._Pages.EnableAll(this.AddInActive);

                this.UpdateStepsEnabled();

                // The search box is enabled, and turns light yellow, only when the add-in is
                // active and the current page supports search.
                bool enableSearchBox = this.AddInActive && this._Pages.PageCanSearch(this._Pages.Current);
                this.toolStripTextBoxSearch.Enabled = enableSearchBox;
                this.toolStripTextBoxSearch.BackColor = (enableSearchBox) ? Color.LightYellow : SystemColors.Control;

                // Items are walked in toolbar order. Tagged buttons before the current page get
                // -DONE, the current one gets -CURRENT, and later ones get -INACTIVE. Spacer
                // labels get Blu before the current step and Gray from it on. For example, on
                // PAGE_RULES steps 1 and 2 are DONE, step 3 is CURRENT, step 4 and Run are
                // INACTIVE, the spacers after steps 1 and 2 are Blu, and the rest are Gray.
                bool beforeCurrent = false;
                
                foreach ( ToolStripItem w in this.toolStrip1.Items)
                {
                    if ( w.Tag != null )
                    {
                        string stag = (string)w.Tag;
                        string bini = GetBaseImageNameForStep(stag);
                        string sresname = null;
                        if (w is ToolStripButton)
                        {
                            if ( stag == _Pages.CurrentKey)
                            {
                                beforeCurrent = true;
                                sresname = bini + "-CURRENT";
                            }
                            else
                            {
                                if (!beforeCurrent)
                                    sresname = bini + "-DONE";
                                else
                                    sresname = bini + "-INACTIVE";
                            }
                        }
                        else if (w is ToolStripLabel)
                        {
                            sresname = bini + ((!beforeCurrent) ? "Blu" : "Gray");
                        }
                        // Images are fetched by key from imageListSteps. Items without a Tag, such
                        // as the settings button, are skipped earlier.
                        if ( sresname != null )
                            w.Image = this.imageListSteps.Images[sresname];
                    }
                }
                // The sub-configuration button is refreshed on every toolbar update.
                this.UpdateSubConfig();
            }
            catch( Exception ex )
            {
                LogDebug(ex);
            }
            finally
            {
                this._eventLocked = false;
                this.toolStrip1.ResumeLayout();
            }
        }

        /// <summary>
        /// Set the correct state of all tabs, while application is in READWRITE or READONLY mode
        /// The difference is just: tsbStep4/tsbStep5 not visible
        /// </summary>
        public void UpdateStepsEnabled()
        {
            try
            {
                // Step 4 needs at least one model and step 5 at least one input, and with no data
                // both are off. Steps 1 to 3 are not changed here.
                bool enableRule = this.AddInActive && this.Data != null && this.Data.Models.Count > 0;
                this.tsbStep4.Enabled = enableRule;
                bool enableModels = this.AddInActive && this.Data != null && this.Data.Inputs.Count > 0;
                this.tsbStep5.Enabled = enableModels;
            }
            catch (Exception) { }
        }

        public void UpdateSubConfig()
        {
            this.tsbSubConfig.Enabled = true;
        }

        /// <summary>
        /// Maps a page key taken from an item's Tag to the prefix of its image keys in
        /// imageListSteps. Blank or unknown keys give null.
        /// </summary>
        private string GetBaseImageNameForStep(string page)
        {
            string rslt = null;
            if (string.IsNullOrWhiteSpace(page))
                return null;
            switch(page)
            {
                case "PAGE_ASM": rslt = "Step1Icon"; break;
                case "PAGE_INPUTS": rslt = "Step2Icon"; break;
                case "PAGE_RULES": rslt = "Step3Icon"; break;
                case "PAGE_MODELS": rslt = "Step4Icon"; break;
                case "PAGE_PLAYER": rslt = "Run"; break;
                case "SPACER": rslt = "Spacer"; break;
            }
            return rslt;
        }
        #endregion

        #region Workflow Management (Wizards)

        public void MoveBack()
        {
            _Pages.SwitchPrevPage();
            UpdateTabUI();
        }

        public void MoveFwrd()
        {
            _Pages.SwitchNextPage();
            UpdateTabUI();
        }

        public void MoveToPage(string pageKey)
        {
            // Marshals to the control's thread, then switches page and refreshes the toolbar. The
            // overload below also passes an option string to the page.
            SystemUtil.InvokeIfRequired(this, () =>
            {
                _Pages.SwitchToPage(pageKey);
                UpdateTabUI();
            });
        }
        public void MoveToPage( string pageKey, string options)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                _Pages.SwitchToPage(pageKey, options);
                UpdateTabUI();
            });
        }
        #endregion

        #region Various Helpers
        public void DoEvents()
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                // Yields 1 ms and pumps pending window messages on the UI thread.
                // WaitForWebPageIdle and EdgeBarDispose rely on it.
                Thread.Sleep(1);
                System.Windows.Forms.Application.DoEvents();
            });
        }
        public bool IsEdgeBarPageUnloading
        {
            get
            {
                // True once the base reports that the page is unloading, or once the control is
                // disposing or disposed. The long setup methods poll it between steps.
                if (this.EdgeBarPageUnloading)
                    return true;
                if (base.Disposing || base.IsDisposed)
                    return true;
                return false;
            }
        }
        private void ToolStripTextBoxSearch_KeyDown(object sender, KeyEventArgs e)
        {
            // Enter and F3 both call OnSearchNext on the current page with the box text. Focus
            // then returns to the box for the next press.
            if (e.KeyCode == Keys.Return || e.KeyCode == Keys.F3)
            {
                if (_Pages.CurrentPage != null)
                {
                    _Pages.CurrentPage.OnSearchNext(toolStripTextBoxSearch.Text);
                    toolStripTextBoxSearch.Focus();
                }
            }
        }

        /// <summary>
        /// Lock function for toolbar , for example when the excessive amount of model cause a change is a long running process
        /// like batch timings, so to prevent unlimited user inputs in each page
        /// </summary>
        /// <param name="value"></param>
        public void LockToolbar(bool value, bool debugVisible)
        {
            // Before LoadPages there is nothing to lock. While locked, steps 1 to 3 and the
            // settings button are off, step 4 stays on only when debugVisible is set, and step 5
            // stays enabled either way.
            if (_Pages == null)
                return;
            SystemUtil.InvokeIfRequired(this, () =>
            {
                this.tsbStep1.Enabled = !value;
                this.tsbStep2.Enabled = !value;
                this.tsbStep3.Enabled = !value;
                this.tsbStep4.Enabled = !value || debugVisible;
                this.tsbStep5.Enabled = true;
                this.tsbSettings.Enabled = !value;
            });
        }
        
        private void ToolStripButtonStepN_CheckedChanged(object sender, EventArgs e)
        {
            try
            {
                // Returns while UpdateTabUI holds _eventLocked.
                if (_eventLocked)
                    return;
                // The sender's Tag is the page key, so clicking step 3 switches to PAGE_RULES.
                // Because CheckOnClick is set, clicking the step that is already checked unchecks
                // it and also lands here. Switching to the same page and running UpdateTabUI then
                // checks it again.
                ToolStripButton ctl = (ToolStripButton)sender;
                string stepKey = (string)ctl.Tag;
                _Pages.SwitchToPage(stepKey);
                UpdateTabUI();
            }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        #endregion

        #region Main Settings Menu
        private void TsiHelp_Click(object sender, EventArgs e)
        {
            try { DoHelp(); }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try { DoAbout(); }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void SettingsToolStripMenuItem_Click(object sender, EventArgs e)
        {
            try { DoSettings(); }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void TsbSettings_ButtonClick(object sender, EventArgs e)
        {
            try { DoSettings(); }
            catch ( Exception ex ) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        /// <summary>
        /// Get DLL file version which should have been updated at each build (see AssemblyVersionUpdater tool)
        /// </summary>
        /// <returns></returns>
        public Version GetSEDCVersion()
        {
            //Get the version information
            Assembly asb = Assembly.GetExecutingAssembly();
            // This four-part version is what OnBeforeDocumentSaveEvent stores, as a string, in the
            // document tag.
            return asb.GetName().Version;
        }

        public void DoAbout()
        {
            //Get the version information
            Assembly asb = Assembly.GetExecutingAssembly();
            FileInfo info = new FileInfo(asb.Location);
            DateTime lastMod = info.LastWriteTime;

            // The suffix depends on MinorRevision: 10 to 99 marks beta, and 100 or more marks
            // alpha preview, with alpha tested first. For example, revision 12 shows *beta*, 150
            // shows *alpha preview*, and 3 shows no suffix.
            Version v = asb.GetName().Version;
            string verFmt = v.ToString();
            // The About text always shows the fixed prefix ahead of the version in parentheses.
            bool isBeta = v.MinorRevision >= 10;
            bool isAlpha = v.MinorRevision >= 100;
            verFmt = "2610" + " (" + verFmt + ")";
            if (isAlpha)
                verFmt += " *alpha preview*";
            else
            if (isBeta)
                verFmt += " *beta*";
            // build a fancy message
            StringBuilder message = new StringBuilder();
            message.AppendLine("Solid Edge Design Configurator 2026");
            message.AppendLine();
            message.AppendLine(LanguageManager.LNG("myEdgeBarControl_prodVer", "Version") + " " + verFmt);
            message.AppendLine(LanguageManager.LNG("myEdgeBarControl_lic", "Current license") + ": " + LanguageManager.TranslateEnum(this.AddinLicense));
            message.AppendLine(LanguageManager.LNG("myEdgeBarControl_lastUpd", "Last updated on") + ": " + lastMod.ToShortDateString());
            if ( LanguageManager.LanguageDebugMode() )
            {
                float dpi = this.GetDPI();
                message.AppendLine(LanguageManager.LNG("myEdgeBarControl_screenDpi", "Current screen DPI") + ": " + dpi.ToString());
            }
            // The non-short-circuit | evaluates both manager flags. The last licensing error is
            // shown when there is one, and the licensed product name otherwise.
            if (AILicenseManager.IsGardeFenLicensingInitialized | AILicenseManager.IsGardeFenLicensingAvailable)
            {
                string s = AILicenseManager.LastGardeFenLicensingError();
                if (string.IsNullOrEmpty(s))
                    s = AILicenseManager.GardeFenLicensedProductName();
                message.AppendLine("GardeFen License: " + s);
            }
            // show the message
            MessageBox.Show(message.ToString(), LanguageManager.LNG("myEdgeBarControl_about", "About"), MessageBoxButtons.OK, MessageBoxIcon.Information);
        }

        public void DoHelp()
        {
            // Opens topic 1 of the help file at a path relative to the add-in.
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "1");
        }

        public void DoSettings()
        {
            // The dialog edits _appSettings in place, seeded with the live tier. On OK, language,
            // preferences and license are applied again in that order. Pages are retranslated and
            // page 1 is reloaded, and the current page gets OnLicenseChange only when the tier
            // changed.
            ELicenseType oldAddinLicense = this.AddinLicense;
            _appSettings.ActiveLicense = this.AddinLicense;
            var status = FormSettings.ShowSettings(this.Window, _appSettings);
            if (status == DialogResult.OK)
            {
                InitializeLanguage();
                InitializePreferences();
                InitializeLicense();
                // Checking step 1 fires the CheckedChanged handler, which switches to page 1. When
                // step 1 is already checked, no event fires.
                tsbStep1.Checked = true;            // to make the change visible
                if (oldAddinLicense != this.AddinLicense)
                    this.OnLicenseChange();
                if ( _Pages != null )
                {
                    _Pages.TranslatePages();
                    // GetPage(1) may return null here, and the reload is then skipped.
                    _Pages.GetPage(1)?.OnReloadPage();     // page 1 could not be translated
                }
                _seApp.StatusBar = "";
            }
        }
        #endregion

        #region Utility Functions
        /// <summary>
        /// Shows the formula editor for moniker.
        /// </summary>
        /// <param name="ctl"></param>
        /// <param name="mdl"></param>
        /// <returns></returns>
        public bool EditExpression(Control ctl, ModelInfo mdl, string meType, string meDesc, bool AddViewVarTag = false)
        {
            try
            {
                // The wait cursor covers the compile-and-edit call and is reset in finally. A
                // failure shows the exception dialog and returns false.
                CursorWait();
                return this.Compiler.CompileAndEditExpression(ctl, mdl, meType, meDesc, AddViewVarTag);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this.Window, ex);
            }
            finally
            {
                this.CursorNormal();
            }
            return false;
        }

        /// <summary>
        /// Turns a FILE moniker into a real path on the filesystem
        /// if unable to resolve, returns same input string.
        /// This does NOT perform a physical check
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public string ResolveFile(string file)
        {
            return ResolveFile(file, "");
        }

        /// <summary>
        /// Turns an absolute file path into relative to current SE DesignConfig path
        /// If cannot, it returns the input
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public string ShortizeFile(string file)
        {
            // Resolves the path first, and returns the input unchanged when that fails or AsmPath
            // is empty. A file in the assembly folder becomes its bare name, e.g. C:\A\x.par with
            // AsmPath C:\A gives x.par. A file elsewhere becomes the relative folder joined to the
            // name.
            var resolved = this.ResolveFile(file);
            if ( string.IsNullOrEmpty(resolved) )
                return file;
            if ( string.IsNullOrEmpty(this.AsmPath) )
                return file;
            // The folder test uses the unresolved input, while the name comes from the resolved
            // path.
            if ( PathUtil.IsSameFileFolder(file,this.AsmPath))
                return Path.GetFileName(resolved);
            string relpath = PathUtil.GetRelativePath(this.AsmPath, Path.GetDirectoryName(resolved));
            if (string.IsNullOrEmpty(relpath))
                return file;
            return Path.Combine(relpath, Path.GetFileName(resolved));
        }

        /// <summary>
        /// Turns a FILE moniker into a real path on the filesystem
        /// if unable to resolve, returns same input string.
        /// This does NOT perform a physical check
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public string ResolveFile(string file, string docpath)
        {
            // Resolution order: a resource-file moniker is extracted to a temporary file and that
            // path is returned, or null when the resource is not found. An existing path is
            // returned as it is. Otherwise PathUtil.FileResolve searches relative to AsmPath and
            // docpath. When nothing resolves, the result is null.
            if (_data.IsResourceFileMoniker(file))
            {
                var item = _data.FindResourceFile(file);
                if (item == null)
                    return null;
                return (item.SaveAsTempFile(false, false));
            }

            // Only existence is checked. The path is not normalized.
            if (File.Exists(file))
                return file;

            // try to resolve either in master doc, or if empty, in doc 
            if (PathUtil.FileResolve(AsmPath, docpath, file, out var outsfile))
            {
                return outsfile;
            }
            return null;
        }

        /// <summary>
        /// Emit error list on SE DesignConfig panel
        /// </summary>
        /// <param name="e"></param>
        /// <returns></returns>
        public void EmitCheckerErrors( CompilerResult cr, string FromPage )
        {
            // The result and the page that produced it are stored in LastCompilerResult and
            // LastOffendingPage. The player page is then opened with SHOW_COMPILER_RESULT, and
            // ResetCheckerErrors clears both values.
            LastCompilerResult = cr;
            LastOffendingPage = FromPage;
            this._Pages.SwitchToPage("PAGE_PLAYER", "SHOW_COMPILER_RESULT");
        }

        /// <summary>
        /// Reset error list
        /// </summary>
        /// <returns></returns>
        public void ResetCheckerErrors()
        {
            LastCompilerResult = null;
            LastOffendingPage = "";
        }

        /// <summary>
        /// Update data model with the data we know at this stage a file is loaded - to be moved at a later time
        /// </summary>
        public bool UpdateDataModel(out string WarningMessage)
        {
            WarningMessage = string.Empty;
            // A failed sync returns its errors as the warning. A successful sync that upgraded
            // action definitions returns an upgrade note and marks the assembly dirty, so a save
            // is offered.
            var status = ModelInfoUtil.UpdateDataModelInfo(this, Data, out var errors, out var ExpressEngineVersionChange);
            if (!status)
            {
                WarningMessage = errors;
            }
            else if (ExpressEngineVersionChange)
            {
                WarningMessage = "One or more mode action definitions has been upgraded from a previous version.";
                MarkDocumentAsDirty();
            }


            return status;
        }

        /// <summary>
        /// Update datamodel version if needed
        /// </summary>
        /// <returns></returns>
        public bool UpgradeDataModel(out string UpgradeMessage)
        {
            UpgradeMessage = string.Empty;
            switch ( Data.Version )
            {
                case "2024.0":          // Hypothetical version upgrades
                    break;
                case "2025.0":
                    break;
            }
            return false;
        }

        /// <summary>
        /// For faailed LOAD of datamodel from storage, it allows to report issue
        /// </summary>
        public CompilerResult LastRuleLoadingError
        {
            get
            {
                // An empty load error maps to CompilerResult.Ok. Otherwise the stored message
                // becomes the detail of a failed result.
                if ( string.IsNullOrEmpty(_rule_loading_error))
                    return CompilerResult.Ok();
                return CompilerResult.Fail("Error loading existing DesignConfig rules.", _rule_loading_error, "");
            }
        }

        #endregion

        #region HOTKEYS

        /// <summary>
        /// Manage keydown events
        /// </summary>
        /// <param name="sender"></param>
        /// <param name="e"></param>
        private void MyEdgeBarControl_KeyDown(object sender, KeyEventArgs e)
        {
            // F2 acts only after LoadPages, and only on a page that supports search.
            if (e.KeyCode == Keys.F2 )
            {
                if (_Pages == null)
                    return;
                if (_Pages.PageCanSearch(_Pages.Current))
                {
                    // after messing around try select on settings then use the shortcut to reactivate focus on the editbox
                    tsbSettings.Select();
                    // The settings drop-down is opened so that the search box inside it can take
                    // focus.
                    tsbSettings.ShowDropDown();
                    toolStripTextBoxSearch.Focus();
                }
            }
        }
        #endregion

        #region iExpression calls from DesignConfig rules

        /// <summary>
        /// To allow pages receiving messages when the main help is being called for this application
        /// </summary>
        public void OnHelp()
        {
            try
            {
                if (_Pages != null && _Pages.CurrentPage != null)
                {
                    _Pages.CurrentPage.OnHelp();
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Called from license events, to switch license and for pages to update themselves
        /// </summary>
        public void OnLicenseChange()
        {
            try
            {
                // Only the current page is notified. Any failure inside the page is swallowed.
                if (_Pages != null && _Pages.CurrentPage != null)
                {
                    _Pages.CurrentPage.OnLicenseChange();
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// To avoid crashing Solid Edge when calling Macros from an embedded web-page, this method
        /// wait (max timeoutMS) until the browser is idle
        /// </summary>
        public void WaitForWebPageIdle(int timeoutMS)
        {
            // Polls every 100 ms and pumps messages in between, until IsWebPageRendering clears or
            // the timeout has passed. For example, 1000 ms allows about ten polls, and a zero or
            // negative timeout returns at once.
            var ts = TimeSpan.FromMilliseconds(timeoutMS);
            var sw = Stopwatch.StartNew();
            while ( this.IsWebPageRendering && sw.Elapsed < ts )
            {
                Thread.Sleep(100);
                this.DoEvents();
            }
        }

        /// <summary>
        /// Set bottom line message in solid edge statusbar
        /// </summary>
        /// <param name="message"></param>
        /// <param name="seconds"></param>
        public void SetSolidEdgeStatusBarMessage(string message, int seconds)
        {
            // The text is written after the delay, not immediately, from a thread-pool
            // continuation, with the prefix SEDC: added. For example, seconds 5 shows it about 5 s
            // later, and errors while writing are ignored.
            Task.Delay(new TimeSpan(0, 0, seconds))
                .ContinueWith((o) =>
                {
                    try {
                        if ( _seApp != null )
                        {
                            _seApp.StatusBar = "SEDC: " + message;
                        }
                    }
                    catch { }
                });
        }

        /// <summary>
        /// Mark Assembly as correctly needing a save, once there is a change in settings
        /// </summary>
        public void MarkDocumentAsDirty()
        {
            // Does nothing while the add-in is inactive or no assembly is bound.
            if ( AddInActive && _asmDoc != null )
            {
                if (!_asmDoc.Dirty)
                    _asmDoc.Dirty = true;        // never put a true if it is already, there may be problems with triggering an event
            }
        }
        #endregion

        #region Drag and Drop - from Windows Explorer

        /// <summary>
        /// DesignConfig can start itself if the user drops a part or assembly, but that cannot be currently part of a DesignConfig, over the SEDC
        /// EdgeBar panel. This is called from ExplorerAddin, with the goal of triggering a BRINGEDGEBARTOFRONT
        /// </summary>
        /// <param name="item"></param>
        /// <returns></returns>
        public bool IsComponentWithRules(object item, out string modelKey)
        {
            // Walks from whatever the UI hands over to the owning document or subassembly
            // occurrence. A select set must hold exactly one item, references and occurrence
            // collections move to their parent, and a sub-occurrence moves to its own occurrence.
            // For a document, only assemblies can carry rules.
            modelKey = string.Empty;
            if ( item == null )
                return false;
            else if ( item is SelectSet )
            {
                SelectSet ss = (SelectSet)item;
                if (ss.Count != 1)
                    return false;
                object obj1 = ss.Item(1);
                return IsComponentWithRules(obj1, out modelKey);
            }
            // From tree, it returns a ModelLink      >> 
            else if (item is Reference)
            {
                Reference r = (Reference)item;
                return IsComponentWithRules(r.ImmediateParent, out modelKey);
            }
            // From canvas, it returns other stuff
            else if (item is Occurrences)
            {
                Occurrences oc = (Occurrences)item;
                return IsComponentWithRules(oc.Parent, out modelKey);
            }
            else if (item is SubOccurrences)
            {
                SubOccurrences oc = (SubOccurrences)item;
                return IsComponentWithRules(oc.Parent, out modelKey);
            }
            else if (item is SubOccurrence)
            {
                return IsComponentWithRules(((SubOccurrence)item).ThisAsOccurrence, out modelKey);
            }
            else if (item is Occurrence)
            {
                var occ = (Occurrence)item;
                // An occurrence with no parent cannot be resolved and is rejected.
                if (occ.Parent == null)     // nonsense, check
                    return false;
                // A part occurrence is judged by its parent assembly. A subassembly occurrence is
                // judged by its own file.
                if (!occ.Subassembly)
                {
                    return IsComponentWithRules(occ.Parent, out modelKey);
                }
                else
                {
                    // Only this path fills modelKey. A match found through a parent document
                    // returns true with an empty key.
                    if (IsFileWithRules(occ.OccurrenceFileName))
                    {
                        modelKey = occ.GetBase64RefKey();
                        return true;
                    }
                }
            }
            else if (item is SolidEdgeDocument)
            {
                SolidEdgeDocument doc = (SolidEdgeDocument)item;
                // Parts and drafts are rejected before storage is queried.
                if (doc.Type != DocumentTypeConstants.igAssemblyDocument)
                    return false;
                try
                {
                    // The document-object overload is tried first. If it throws, the check is
                    // repeated with the document's full name.
                    return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", doc);
                }
                catch
                {
                    // On 2025 if an object is passed it will crash, but support the old signature too
                    return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", doc.FullName);
                }
            }
            return false;
        }

        public bool IsFileWithRules(string file)
        {
            return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", file);
        }

        public void EditAssemblyInPlace(string modelKey)
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                try
                {
                    // An unknown key resolves to null, and nothing happens. Otherwise the
                    // occurrence is selected alone before the command starts.
                    Occurrence occ = KeyContext.GetOccurrenceFromBase64Key(modelKey);
                    if (occ == null)
                        return;
                    AddToSelectSet(occ, true);
                    _seApp.StartCommand((SolidEdgeCommandConstants)EditInPlaceCommandId);
                }
                catch (Exception ex) { UIUtil.ShowExceptionDialog(Window, ex); }
            });
        }
        #endregion

        #region External API Calls (Macros)

        /// <summary>
        /// Get the datamodel as prtty JSON
        /// </summary>
        /// <returns></returns>
        /// <exception cref="ApplicationException"></exception>
        public string GetDataModelAsJson()
        {
            if (Data == null)
                throw new ApplicationException("DesignConfig DataModel is not initialized");
            // GetDataModelAsJson and GetDataInputsAsJson differ only in the flag passed to AsJson.
            return _data.AsJson(false);
        }

        /// <summary>
        /// Get the datamodel as prtty JSON
        /// </summary>
        /// <returns></returns>
        /// <exception cref="ApplicationException"></exception>
        public string GetDataInputsAsJson()
        {
            if (Data == null)
                throw new ApplicationException("DesignConfig DataModel is not initialized");
            return _data.AsJson(true);
        }

        /// <summary>
        /// Analyze BOM (must be in READONLY mode)
        /// </summary>
        /// <param name="AttributeNames"></param>
        /// <returns></returns>
        public string GetBomAsJson(string Options)
        {
            // Called from another thread, the method re-enters itself on the UI thread and returns
            // that result.
            if (this.InvokeRequired)
                return SystemUtil.InvokeIfRequired(this, () => { return GetBomAsJson(Options); });
            var AttributeNames = new List<string>();
            string sAttributeNames = TagsUtil.DecodeTagInString(Options, "(ATTRIBS=");
            if ( !string.IsNullOrEmpty(sAttributeNames))
            {
                AttributeNames.AddRange(sAttributeNames.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries));
            }
            // The text after (ATTRIBS= is split on commas into extra property names. PARTLIST wins
            // over ATOMICBOM, which wins over FLATBOM, whatever their order in the string. For
            // example, "(FLATBOM)(PARTLIST)" reads a part list.
            bool FlatMode = TagsUtil.IsTagInString(Options, "(FLATBOM)");
            bool AtomicMode = TagsUtil.IsTagInString(Options, "(ATOMICBOM)");
            bool PartListMode = TagsUtil.IsTagInString(Options, "(PARTLIST)");

            JsonSerializerSettings settings = new JsonSerializerSettings();
            settings.Formatting = Formatting.Indented;
            string s;
            var bopt = BomOptions.Default;
            bopt.PropertyNames.AddRange(AttributeNames);
            if (FlatMode)
                bopt.BomMode = E_BOM_Mode.BomList;
            if (AtomicMode)
                bopt.BomMode = E_BOM_Mode.Atomic;
            if (PartListMode)
                bopt.BomMode = E_BOM_Mode.PartList;
            BomManager bm = new BomManager(bopt);
            var it = bm.ReadBOM(_asmDoc);
            // In BomTree mode only the first returned item is serialized. The other modes
            // serialize the whole list, indented.
            if (bopt.BomMode == E_BOM_Mode.BomTree)
            {
                var item = it[0];
                s = JsonConvert.SerializeObject(item, settings);
                return s;
            }
            else
            { 
                s = JsonConvert.SerializeObject(it, settings);
                return s;
            }
        }

        /// <summary>
        /// Pack&Go from external API (setting rules needed)
        /// </summary>
        public bool PackAndGo(string Target, string Options)
        {
            // Clears the cached name and path so both are read again from the document. A target
            // ending in .asm, matched case-insensitively, is a file name and goes into the
            // assembly folder when it has no folder. Any other target is a folder and keeps the
            // current file name. For example, copy.asm becomes AsmPath\copy.asm, and D:\out
            // receives AsmFile.
            _AsmFile = string.Empty;
            _AsmPath = string.Empty;
            var asmName = AsmFile;
            var asmPath = AsmPath;
            bool asmMode = false;
            bool removeRules = TagsUtil.IsTagInString(Options, "(REMOVERULES)");
            if ( string.IsNullOrEmpty(Target))
            {
                throw new System.ArgumentNullException("Target");
            }
            // A null or empty target has already been rejected by this point.
            if ( Target.EndsWith(".asm", StringComparison.CurrentCultureIgnoreCase))
            {
                asmMode = true;
                if (string.IsNullOrEmpty(Path.GetDirectoryName(Target)))
                {
                    Target = Path.Combine(asmPath, Target);
                }
            }
            // In file mode the folder and name are split from the target. In folder mode the
            // target is the folder and the name is the current assembly's.
            var exportPath = asmMode ? Path.GetDirectoryName(Target) : Target;
            var exportFile = asmMode ? Path.GetFileName(Target) : asmName;
            try
            {
                // LockEvents makes OnBeforeDocumentSaveEvent and the page handlers ignore events
                // fired by the save-as. It is cleared even if the save throws.
                this.LockEvents = true;
                _asmDoc.AssemblySaveAs(exportPath, exportFile, removeRules);
            }
            finally
            {
                this.LockEvents = false;
            }
            return true;
        }

        public string[] GetInputFields(bool RequiredOnly)
        {
            if (Data == null)
                throw new ApplicationException("DesignConfig DataModel is not initialized");
            if ( !Data.Activated )
                return new string[0];
            // Suppressed inputs are always left out. With RequiredOnly, only the required ones
            // remain. An inactive model gives an empty array.
            var ss = from inp in Data.Inputs where (inp.Suppressed ? false : (RequiredOnly ? inp.Required : true)) select inp.Name;
            return ss.ToArray();
        }

        public bool HasDesignConfigData
        {
            get
            {
                // False without a model, with an inactive model, or with an empty one.
                if (Data == null)
                    return false;
                if ( !Data.Activated)
                    return false;
                return !Data.IsEmpty();
            }
        }

        internal void EscalateLicense()
        {
            int lck;
            // Tries advanced first, then standard, through the fallback checkout, and calls
            // SetLicense for the first tier whose code is 0. AddinLicense already holds that
            // fallback result when SetLicense runs.
            AddinLicense = AILicenseManager.SetActiveLicenseAutoFallback(ELicenseType.advanced, out lck);
            if ( lck == 0 )
            {
                SetLicense(ELicenseType.advanced);
                return;
            }
            AddinLicense = AILicenseManager.SetActiveLicenseAutoFallback(ELicenseType.standard, out lck);
            if ( lck == 0 )
            {
                SetLicense(ELicenseType.standard);
            }
        }

        /// <summary>
        /// Pipe the last committed values to a DAT file
        /// </summary>
        /// <param name="datFile"></param>
        /// <param name="outErrors"></param>
        /// <returns></returns>
        public bool SaveCurrentDatFile(string datFile, out string outErrors)
        {
            outErrors = "";
            try
            {
                // This will mimick the format of DesignManagerV10 (not much readable)
                var sFile = "[VALUES]" + System.Environment.NewLine;
                // Writes a [VALUES] header followed by one key=value line per committed value, in
                // key enumeration order. For example, values W=10 and H=5 give [VALUES], W=10,
                // H=5.
                var LastCommittedValues = Compiler.LastCommittedValues;

                // Returns false with a reason when there are no committed values.
                if (LastCommittedValues == null || LastCommittedValues.Count == 0)
                {
                    outErrors = "Current input has no value to save.";
                    return false;
                }

                foreach (var key in LastCommittedValues.Keys)
                {
                    var a = key + "=" + LastCommittedValues[key] + System.Environment.NewLine;
                    sFile += a;
                }

                // Written as UTF-16 text. Any write error is returned through outErrors.
                System.IO.File.WriteAllText(datFile, sFile, System.Text.Encoding.Unicode);
                return true;
            }
            catch (Exception ex)
            {
                outErrors = ex.Message;
            }
            return false;
        }

        public void SetRunnerContext( ModelRunContext runCtx )
        {
            _runnerContext = runCtx;
        }

        public void SetCurrentRunner( ExpressRunner runner )
        {
            _currentRunner = runner;
        }
        #endregion

        #region Right-top toolbar, in-place edit

        private void tsbSubConfig_DropDownOpening(object sender, EventArgs e)
        {
            try
            {
                // First function, if only a single subassembly occurrence is selected, switch IPE to it (if it has ENABLED rules)
                List<OccurrenceInfo> occ_info = KeyContext.GetSelectedModels();
                // If exactly one non-main assembly is selected and it carries the SEDC property,
                // in-place editing starts on it at once, and the menu is not rebuilt.
                if ( occ_info != null && occ_info.Count == 1 )
                {
                    OccurrenceInfo o = occ_info.First();
                    if (o != null && o.ModelType == ModelInfo.EModelType.assembly && !o.IsMainAssembly)
                    {
                        Occurrence selocc = KeyContext.GetOccurrenceFromBase64Key(o.ModelKey);
                        if (selocc.HasCustomProperty(Const.Prop_SEDC))
                        {
                            this.EditAssemblyInPlace(o.ModelKey);
                            return;
                        }
                    }
                }

                // Second function, find a SEDC-enabled subassembly and edit it IPE
                List<OccurrenceInfo> subass = AsmDoc.GetSubAssemblies(Const.Prop_SEDC);
                // Otherwise the menu is rebuilt from scratch on every opening with each
                // SEDC-tagged subassembly. With none found, it stays empty.
                tsbSubConfig.DropDownItems.Clear();
                if (subass == null || subass.Count == 0)
                    return;
                // Each item keeps its OccurrenceInfo in Tag. Hovering highlights that subassembly,
                // and clicking starts in-place editing on it.
                subass.ForEach(sm =>
                {
                    var tsm = new System.Windows.Forms.ToolStripMenuItem();
                    tsm.Text = sm.Name;
                    tsm.Size = new System.Drawing.Size(200, 22);
                    tsm.Tag = sm;
                    tsm.Click += new System.EventHandler(this.TsiSubConfig_Click);
                    tsm.MouseHover += new EventHandler(this.TsiSubConfig_MouseHover);
                    tsm.Image = this.ImageList.Images["ASM"];
                    tsbSubConfig.DropDownItems.Add(tsm);
                });
            }
            catch ( Exception ex) { UIUtil.ShowExceptionDialog(Window, ex); }
        }

        private void TsiSubConfig_MouseHover(object sender, EventArgs e)
        {
            var w = sender as ToolStripDropDownItem;
            if (w == null)
                return;
            // The object overload of Highlight resolves the OccurrenceInfo by its ModelKey and
            // clears the previous highlight.
            var sm = (OccurrenceInfo)w.Tag;
            this.Highlight((object)sm);
        }

        private void TsiSubConfig_Click(object sender, EventArgs e)
        {
            var w = sender as ToolStripDropDownItem;
            if (w == null)
                return;
            // The item's Tag supplies the key for EditAssemblyInPlace.
            var sm = (OccurrenceInfo)w.Tag;
            this.EditAssemblyInPlace(sm.ModelKey);
        }

        private void tsbSubConfig_DropDownClosed(object sender, EventArgs e)
        {
            ClearHighlight(); //  Just ensure to remove any glasses eventually left after SE bullshit button click
        }
        #endregion

        #region Right-top toolbar, pack-and-go, import/export
        private void tsbPackAndGo_Click(object sender, EventArgs e)
        {
            // Modifier keys choose the action. Ctrl+Alt+Shift with a debugger attached runs
            // DoDebug, Shift saves the rules to JSON, Ctrl loads them, and a plain click opens
            // pack and go. Shift is tested before Ctrl, so Ctrl+Shift saves.
            if ( System.Diagnostics.Debugger.IsAttached && WinUtility.IsCtrlAltShiftPressed() )
            {
                this.DoDebug();
            }
            else if (WinUtility.IsShiftPressed()) { this.DoSaveRules(); }
            else if (WinUtility.IsCtrlPressed()) { this.DoLoadRules(); }
            else this.DoPackAndGo();
        }

        public void DoPackAndGo()
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                bool asmMode = false;
                // Both cached values are emptied so the dialog starts from the document's current
                // name and folder.
                _AsmFile = string.Empty;        // force refresh by property func
                _AsmPath = string.Empty;
                var asmName = AsmFile;
                var asmPath = AsmPath;
                bool removeRules = false;
                // The dialog returns, by ref, either Solid Edge's own pack and go (asmMode) or a
                // copy of the assembly to a chosen folder and name, with or without rules.
                var status = FormPackAndGo.ShowPackAndGo(this.Window, ref asmMode, ref asmName, ref asmPath, ref removeRules);
                if (status != DialogResult.OK)
                    return;
                if (asmMode)
                    SolidEdgeUtil.StartPackAndGo(_seApp);
                else
                {
                    var check = Path.Combine(asmPath, asmName);
                    // Copying onto the current file is refused before any save is attempted.
                    if (PathUtil.IsSameFileFullPath(_asmDoc.FullName,check))
                    {
                        UIUtil.ShowInfoDialog(Window, LanguageManager.LNG("formPackAndGo_export_samefile", "Cannot Pack&Go on the same assembly filename."));
                        return;
                    }
                    // This here is a new implementation of AssemblySaveAs to reset view orientatation to front
                    // and it does a SetDesignInputs directly
                    try
                    {
                        // The add-in's save-as runs with LockEvents set, so its own document
                        // events are skipped.
                        this.LockEvents = true;
                        _asmDoc.AssemblySaveAs(asmPath, asmName, removeRules);
                        // Success is judged by the target file existing afterwards. The folder is
                        // then opened with that file selected.
                        if (File.Exists(check))
                        {
                            UIUtil.ShowInfoDialog(Window, LanguageManager.LNG("formPackAndGo_export_ok", "Assembly exported successfully."));
                            UIUtil.OpenFolderSelectFiles(check);
                        }
                        else
                        {
                            UIUtil.ShowWarningDialog(Window, LanguageManager.LNG("formPackAndGo_export_fail", "Assembly export to target folder failed!"));
                        }
                    }
                    catch (Exception ex)
                    {
                        UIUtil.ShowExceptionDialog(Window, ex);
                    }
                    finally
                    {
                        this.LockEvents = false;
                    }
                }
            });
        }

        public void DoSaveRules()
        {
            // An empty model has nothing to save, and the method returns without showing a dialog.
            if (_data.IsEmpty())
                return;
            SystemUtil.InvokeIfRequired(this, () =>
            {
                // Only the dialog runs inside the ThemeDisabled scope. The file is written after
                // the scope ends.
                using (_seApp.ThemeDisabled())
                {
                    saveFileDialog1.Title = LanguageManager.LNG("myEdgeBarControl_saverules", "Save internal SEDC rules to file");
                    saveFileDialog1.OverwritePrompt = true;
                    saveFileDialog1.Filter = "SEDC rules (*.json)|*.json";
                    saveFileDialog1.DefaultExt = "json";
                    // The proposed name is the assembly name with a .json extension.
                    saveFileDialog1.FileName = Path.ChangeExtension(AsmFile, ".json");
                    var result = saveFileDialog1.ShowDialog(Window);
                    if (result != DialogResult.OK)
                        return;
                }
                try
                {
                    var sTarget = saveFileDialog1.FileName;
                    System.IO.File.WriteAllText(sTarget, GetDataModelAsJson());
                }
                catch
                {
                    UIUtil.ShowWarningDialog(Window, "Failed to save SEDC rules to json.");
                }
            });
        }

        public void DoLoadRules()
        {
            SystemUtil.InvokeIfRequired(this, () =>
            {
                string s;
                using (_seApp.ThemeDisabled())
                {
                    openFileDialog1.Title = LanguageManager.LNG("myEdgeBarControl_loadrules", "Load internal SEDC rules from file");
                    openFileDialog1.Filter = "SEDC rules (*.json)|*.json";
                    openFileDialog1.DefaultExt = "json";
                    openFileDialog1.FileName = Path.ChangeExtension(AsmFile, ".json");
                    var result = openFileDialog1.ShowDialog(Window);
                    if (result != DialogResult.OK)
                        return;
                }
                s = openFileDialog1.FileName;
                // A name that does not exist returns quietly, without a warning.
                if (!File.Exists(openFileDialog1.FileName))
                    return;
                try
                {
                    var sTarget = s;
                    string json = System.IO.File.ReadAllText(sTarget);
                    JsonSerializerSettings settings = new JsonSerializerSettings();
                    settings.Formatting = Formatting.Indented;
                    // The JSON must describe a whole DataModel. Any parse or storage error shows
                    // one warning.
                    var dm = (DataModel)JsonConvert.DeserializeObject(json, typeof(DataModel), settings);
                    if (dm != null)
                    {
                        // The loaded model replaces _data entirely and is written to the document
                        // storage at once. Page 1 is then shown and reloaded, and a JSON null
                        // keeps the current model.
                        _data = dm;
                        this.SaveDataModelToStorage();
                        _Pages.SwitchToPage(1);
                        _Pages.GetPage(1).OnReloadPage();
                    }
                }
                catch
                {
                    UIUtil.ShowWarningDialog(Window, "Failed to load SEDC rules from json.");
                }
            });
        }
        #endregion

        #region Dispose and Threads

        /// <summary>
        /// Do a full shutdown (NOT dispose) of the control
        /// </summary>
        private void EdgeBarDispose()
        {
            LogDebug("MyEdgeBarControl: EdgeBarDispose.");
            // If disposal arrives while _PageSelected is still building the UI, pending messages
            // are pumped once first. Each resource is then released in its own try block, so one
            // failure does not stop the rest.
            if (IsUserInterfaceRendering)
            {
                SystemUtil.Debug("EdgeBarDispose called while UI is initializing.");
                DoEvents();
            }
            try
            {
                // The highlight set and its backup are dropped together.
                if (_hlSet != null)
                {
                    RemoveHighlight();
                    _hlSet = null;
                    _highlightSetBackup = null;
                }
            }
            catch { }
            try
            {
                if (_compiler != null)
                {
                    // Watcher options are saved before the compiler is disposed.
                    _compiler.SaveVarWatcherOptions();
                    _compiler.Dispose();
                    _compiler = null;
                }
            }
            catch { }
            try
            {
                if (_appSettings != null)
                {
                    // Settings are written on a thread-pool task, which also clears the field, so
                    // disposal does not wait for the write.
                    Task.Run(new Action(() =>
                    {
                        _appSettings.WriteToUserSettings();
                        _appSettings = null;
                    }));
                }
            }
            catch { }
            try
            {
                if (_sysIcons != null)
                {
                    _sysIcons.Dispose();
                    _sysIcons = null;
                }
            }
            catch { }
            try
            {
                if (_actionManager != null)
                {
                    _actionManager.Dispose();
                    _actionManager = null;
                }
            }
            catch { }
            try
            {
                if (_Pages != null)
                {
                    _Pages.EnterPage -= new EventHandler<WizardManagerEventArgs<MyEdgeBarControl>>(Pages_EnterPage);
                    _Pages.Dispose();
                    _Pages = null;
                }
            }
            catch { }
            // Model, runner context and runner references are dropped, so nothing holds the
            // previous session's data.
            _actionManager = null;
            _data = null;
            _runnerContext = null;
            _currentRunner = null;
            // The page and step handlers are detached, so no later event reaches the dismantled
            // control.
            this.PageSelected -= new EventHandler(this.MyEdgeBarControl_PageSelected);
            this.PageUnSelected -= new EventHandler(this.MyEdgeBarControl_PageUnSelected);
            this.PageGotFocus -= new EventHandler(this.MyEdgeBarControl_PageGotFocus);
            this.PageLostFocus -= new EventHandler(this.MyEdgeBarControl_PageLostFocus);
            this.tsbStep1.CheckedChanged -= new EventHandler(ToolStripButtonStepN_CheckedChanged);
            this.tsbStep2.CheckedChanged -= new EventHandler(ToolStripButtonStepN_CheckedChanged);
            this.tsbStep3.CheckedChanged -= new EventHandler(ToolStripButtonStepN_CheckedChanged);
            this.tsbStep4.CheckedChanged -= new EventHandler(ToolStripButtonStepN_CheckedChanged);
            this.tsbStep5.CheckedChanged -= new EventHandler(ToolStripButtonStepN_CheckedChanged);
            try
            {
                // The occurrence given to InitAsWorker has its COM wrapper released explicitly.
                if (_asmOcc != null)
                    Marshal.ReleaseComObject(_asmOcc);
                _asmOcc = null;
            }
            catch { }
        }

        public void GarbageCollect()
        {
            // Collect, wait for finalizers, then collect again. The second pass reclaims objects
            // whose finalizers ran during the first, including released COM wrappers.
            GC.Collect();
            GC.WaitForPendingFinalizers();
            GC.Collect();
        }
        #endregion

        #region Debugging
        private void DoDebug()
        {
            // DelayCompute stays on for the whole loop and is reset in finally.
            _seApp.DelayCompute = true;
            try
            {
                Array fu = Array.CreateInstance(typeof(string), 0);
                // Every file the assembly reports as needing an inter-document update is opened.
                // Those for which the out flag comes back true are closed again without saving.
                _asmDoc.InterDocumentUpdate.GetFilesToUpdate(out fu);
                foreach ( var ff in fu)
                {
                    var d = SolidEdgeUtil.GetDocumentFromFile(_seApp, (string)ff, SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing, out Boolean fs);
                    if (fs)
                        d.Close(false);
                }
            }
            finally
            {
                _seApp.DelayCompute = false;
            }
        }

        private void ThemeChangedDebugMessage(int from, int to)
        {
        }
        #endregion

        #region Windows Forms Designed Code
        /// <summary> 
        /// Clean up any resources being used.
        /// </summary> 
        protected override void Dispose(bool disposing)
        {
            // EdgeBarDispose runs only on explicit disposal, before the designer components and
            // the base control are disposed.
            if (disposing)
            {
                EdgeBarDispose();
            }
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(GardeFen.DesignConfigAddin.MyEdgeBarControl));
            this.toolStrip1 = new System.Windows.Forms.ToolStrip();
            this.tslSteps = new System.Windows.Forms.ToolStripLabel();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.MainImageList = new System.Windows.Forms.ImageList(this.components);
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.HeaderPanel = new System.Windows.Forms.Panel();
            this.WizardPageContainer = new System.Windows.Forms.Panel();
            this.imageListSteps = new System.Windows.Forms.ImageList(this.components);
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.tsbStep1 = new System.Windows.Forms.ToolStripButton();
            this.tslStep1 = new System.Windows.Forms.ToolStripLabel();
            this.tsbStep2 = new System.Windows.Forms.ToolStripButton();
            this.tslStep2 = new System.Windows.Forms.ToolStripLabel();
            this.tsbStep3 = new System.Windows.Forms.ToolStripButton();
            this.tslStep3 = new System.Windows.Forms.ToolStripLabel();
            this.tsbStep4 = new System.Windows.Forms.ToolStripButton();
            this.tslStep4 = new System.Windows.Forms.ToolStripLabel();
            this.tsbStep5 = new System.Windows.Forms.ToolStripButton();
            this.tsbSettings = new System.Windows.Forms.ToolStripSplitButton();
            this.tsiSearch = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripTextBoxSearch = new System.Windows.Forms.ToolStripTextBox();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiSettings = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiSwitchLicense = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiLicenseBasic = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiLicenseStandard = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiLicenseAdvanced = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiReleaseLicense = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem3 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiHelp = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem4 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiAbout = new System.Windows.Forms.ToolStripMenuItem();
            this.tsbSubConfig = new System.Windows.Forms.ToolStripDropDownButton();
            this.tsbPackAndGo = new System.Windows.Forms.ToolStripButton();
            this.toolStrip1.SuspendLayout();
            this.HeaderPanel.SuspendLayout();
            this.SuspendLayout();
            // 
            // toolStrip1
            // 
            this.toolStrip1.AllowMerge = false;
            this.toolStrip1.BackColor = System.Drawing.SystemColors.Control;
            this.toolStrip1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.toolStrip1.GripMargin = new System.Windows.Forms.Padding(0);
            this.toolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStrip1.ImageScalingSize = new System.Drawing.Size(24, 24);
            this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tslSteps,
            this.tsbStep1,
            this.tslStep1,
            this.tsbStep2,
            this.tslStep2,
            this.tsbStep3,
            this.tslStep3,
            this.tsbStep4,
            this.tslStep4,
            this.tsbStep5,
            this.toolStripSeparator1,
            this.tsbSettings,
            this.tsbSubConfig,
            this.tsbPackAndGo});
            this.toolStrip1.Location = new System.Drawing.Point(0, 0);
            this.toolStrip1.Name = "toolStrip1";
            this.toolStrip1.Padding = new System.Windows.Forms.Padding(0);
            this.toolStrip1.RenderMode = System.Windows.Forms.ToolStripRenderMode.Professional;
            this.toolStrip1.Size = new System.Drawing.Size(436, 32);
            this.toolStrip1.Stretch = true;
            this.toolStrip1.TabIndex = 1;
            this.toolStrip1.Text = "toolStrip1";
            // 
            // tslSteps
            // 
            this.tslSteps.Name = "tslSteps";
            this.tslSteps.Size = new System.Drawing.Size(45, 29);
            this.tslSteps.Text = "Steps";
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.AutoSize = false;
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 32);
            // 
            // MainImageList
            // 
            for (int i = 0; i < 63; i++) this.MainImageList.Images.Add((System.Drawing.Image)resources.GetObject("MainImageList.Placeholder"));
            this.MainImageList.TransparentColor = System.Drawing.Color.Transparent;
            this.MainImageList.Images.SetKeyName(0, "ASM");
            this.MainImageList.Images.SetKeyName(1, "ASMALT");
            this.MainImageList.Images.SetKeyName(2, "ASMFAM");
            this.MainImageList.Images.SetKeyName(3, "PART");
            this.MainImageList.Images.SetKeyName(4, "PARTALT");
            this.MainImageList.Images.SetKeyName(5, "PARFAM");
            this.MainImageList.Images.SetKeyName(6, "PATITEM");
            this.MainImageList.Images.SetKeyName(7, "COPYPART");
            this.MainImageList.Images.SetKeyName(8, "DRAFT");
            this.MainImageList.Images.SetKeyName(9, "ASMINT");
            this.MainImageList.Images.SetKeyName(10, "PARTINT");
            this.MainImageList.Images.SetKeyName(11, "DUP-OVERLAY");
            this.MainImageList.Images.SetKeyName(12, "STAR");
            this.MainImageList.Images.SetKeyName(13, "FILE");
            this.MainImageList.Images.SetKeyName(14, "INPUT");
            this.MainImageList.Images.SetKeyName(15, "DELETE");
            this.MainImageList.Images.SetKeyName(16, "CANCEL");
            this.MainImageList.Images.SetKeyName(17, "CHECK");
            this.MainImageList.Images.SetKeyName(18, "THREEDOT");
            this.MainImageList.Images.SetKeyName(19, "CONST");
            this.MainImageList.Images.SetKeyName(20, "TAG");
            this.MainImageList.Images.SetKeyName(21, "EDIT");
            this.MainImageList.Images.SetKeyName(22, "FIELD");
            this.MainImageList.Images.SetKeyName(23, "FIELDHID");
            this.MainImageList.Images.SetKeyName(24, "FIELDVIS");
            this.MainImageList.Images.SetKeyName(25, "FUNCTION");
            this.MainImageList.Images.SetKeyName(26, "OPTIONS");
            this.MainImageList.Images.SetKeyName(27, "VARBIND");
            this.MainImageList.Images.SetKeyName(28, "PROPBIND");
            this.MainImageList.Images.SetKeyName(29, "TRUTHTABLE");
            this.MainImageList.Images.SetKeyName(30, "CONDTABLE");
            this.MainImageList.Images.SetKeyName(31, "CADPROP");
            this.MainImageList.Images.SetKeyName(32, "CADVAR");
            this.MainImageList.Images.SetKeyName(33, "FUNCRULE");
            this.MainImageList.Images.SetKeyName(34, "RENAMERULE");
            this.MainImageList.Images.SetKeyName(35, "SAVE");
            this.MainImageList.Images.SetKeyName(36, "OPEN");
            this.MainImageList.Images.SetKeyName(37, "MISSINGFILE");
            this.MainImageList.Images.SetKeyName(38, "FEATURE");
            this.MainImageList.Images.SetKeyName(39, "CAT-DRAFTING");
            this.MainImageList.Images.SetKeyName(40, "CAT-WORKFLOW");
            this.MainImageList.Images.SetKeyName(41, "CAT-MODELING");
            this.MainImageList.Images.SetKeyName(42, "CAT-PARAMETERS");
            this.MainImageList.Images.SetKeyName(43, "FEATURE-SUPPRESS");
            this.MainImageList.Images.SetKeyName(44, "COMP-REMOVE");
            this.MainImageList.Images.SetKeyName(45, "COMP-REPLACE");
            this.MainImageList.Images.SetKeyName(46, "COMP-RENAME");
            this.MainImageList.Images.SetKeyName(47, "MATERIAL-SET");
            this.MainImageList.Images.SetKeyName(48, "FACESTYLE-SET");
            this.MainImageList.Images.SetKeyName(49, "CAD-COMMAND");
            this.MainImageList.Images.SetKeyName(50, "PLACE-PART");
            this.MainImageList.Images.SetKeyName(51, "DRAFT-UPDATE");
            this.MainImageList.Images.SetKeyName(52, "CODE-REMARKS");
            this.MainImageList.Images.SetKeyName(53, "CODE-GROUP");
            this.MainImageList.Images.SetKeyName(54, "CODE-GROUPEND");
            this.MainImageList.Images.SetKeyName(55, "CODE-LOOP");
            this.MainImageList.Images.SetKeyName(56, "CODE-LOOPNEXT");
            this.MainImageList.Images.SetKeyName(57, "CODE-COMMAND");
            this.MainImageList.Images.SetKeyName(58, "CODE-EVAL");
            this.MainImageList.Images.SetKeyName(59, "CALL-CONFIG");
            this.MainImageList.Images.SetKeyName(60, "COMP-CONFIG");
            this.MainImageList.Images.SetKeyName(61, "QUICK-SHEET");
            this.MainImageList.Images.SetKeyName(62, "VIEW-CONFIG");
            // 
            // HeaderPanel
            // 
            this.HeaderPanel.AutoSize = true;
            this.HeaderPanel.BackColor = System.Drawing.SystemColors.Control;
            this.HeaderPanel.Controls.Add(this.toolStrip1);
            this.HeaderPanel.Dock = System.Windows.Forms.DockStyle.Top;
            this.HeaderPanel.Location = new System.Drawing.Point(0, 0);
            this.HeaderPanel.Margin = new System.Windows.Forms.Padding(0);
            this.HeaderPanel.Name = "HeaderPanel";
            this.HeaderPanel.Size = new System.Drawing.Size(436, 32);
            this.HeaderPanel.TabIndex = 4;

            // Switch buttons: WHITE THEME of SEDC panels in V226
            for (int i = 0; i < 16; i++) this.imageListSteps.Images.Add((System.Drawing.Image)resources.GetObject("imageListSteps.Placeholder"));
            this.imageListSteps.TransparentColor = System.Drawing.Color.Transparent;
            this.imageListSteps.Images.SetKeyName(0, "Step1Icon-INACTIVE");
            this.imageListSteps.Images.SetKeyName(1, "Step1Icon-CURRENT");
            this.imageListSteps.Images.SetKeyName(2, "Step1Icon-DONE");
            this.imageListSteps.Images.SetKeyName(3, "Step2Icon-INACTIVE");
            this.imageListSteps.Images.SetKeyName(4, "Step2Icon-CURRENT");
            this.imageListSteps.Images.SetKeyName(5, "Step2Icon-DONE");
            this.imageListSteps.Images.SetKeyName(6, "Step3Icon-INACTIVE");
            this.imageListSteps.Images.SetKeyName(7, "Step3Icon-CURRENT");
            this.imageListSteps.Images.SetKeyName(8, "Step3Icon-DONE");
            this.imageListSteps.Images.SetKeyName(9, "Step4Icon-INACTIVE");
            this.imageListSteps.Images.SetKeyName(10, "Step4Icon-CURRENT");
            this.imageListSteps.Images.SetKeyName(11, "Step4Icon-DONE");
            this.imageListSteps.Images.SetKeyName(12, "Run-INACTIVE");
            this.imageListSteps.Images.SetKeyName(13, "Run-CURRENT");
            this.imageListSteps.Images.SetKeyName(14, "SpacerGray");
            this.imageListSteps.Images.SetKeyName(15, "SpacerBlu");
            // 
            // WizardPageContainer
            // 
            this.WizardPageContainer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.WizardPageContainer.Location = new System.Drawing.Point(0, 32);
            this.WizardPageContainer.Margin = new System.Windows.Forms.Padding(0);
            this.WizardPageContainer.Name = "WizardPageContainer";
            this.WizardPageContainer.Size = new System.Drawing.Size(436, 602);
            this.WizardPageContainer.TabIndex = 0;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // tsbStep1
            // 
            this.tsbStep1.BackColor = System.Drawing.SystemColors.Control;
            this.tsbStep1.CheckOnClick = true;
            this.tsbStep1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbStep1.ForeColor = System.Drawing.Color.Transparent;
            this.tsbStep1.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step1Icon_INACTIVE;
            this.tsbStep1.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbStep1.Margin = new System.Windows.Forms.Padding(2, 0, 0, 0);
            this.tsbStep1.Name = "tsbStep1";
            this.tsbStep1.Overflow = System.Windows.Forms.ToolStripItemOverflow.Never;
            this.tsbStep1.Size = new System.Drawing.Size(29, 32);
            this.tsbStep1.Tag = "PAGE_ASM";
            // 
            // tslStep1
            // 
            this.tslStep1.AutoSize = false;
            this.tslStep1.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
            this.tslStep1.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tslStep1.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
            this.tslStep1.Name = "tslStep1";
            this.tslStep1.Size = new System.Drawing.Size(15, 23);
            this.tslStep1.Tag = "SPACER";
            // 
            // tsbStep2
            // 
            this.tsbStep2.BackColor = System.Drawing.SystemColors.Control;
            this.tsbStep2.CheckOnClick = true;
            this.tsbStep2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbStep2.ForeColor = System.Drawing.Color.Transparent;
            this.tsbStep2.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step2Icon_INACTIVE;
            this.tsbStep2.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbStep2.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
            this.tsbStep2.Name = "tsbStep2";
            this.tsbStep2.Size = new System.Drawing.Size(29, 32);
            this.tsbStep2.Tag = "PAGE_INPUTS";
            // 
            // tslStep2
            // 
            this.tslStep2.AutoSize = false;
            this.tslStep2.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
            this.tslStep2.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tslStep2.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
            this.tslStep2.Name = "tslStep2";
            this.tslStep2.Size = new System.Drawing.Size(16, 24);
            this.tslStep2.Tag = "SPACER";
            // 
            // tsbStep3
            // 
            this.tsbStep3.BackColor = System.Drawing.SystemColors.Control;
            this.tsbStep3.CheckOnClick = true;
            this.tsbStep3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbStep3.ForeColor = System.Drawing.Color.Transparent;
            this.tsbStep3.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step3Icon_INACTIVE;
            this.tsbStep3.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbStep3.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
            this.tsbStep3.Name = "tsbStep3";
            this.tsbStep3.Size = new System.Drawing.Size(29, 32);
            this.tsbStep3.Tag = "PAGE_RULES";
            // 
            // tslStep3
            // 
            this.tslStep3.AutoSize = false;
            this.tslStep3.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
            this.tslStep3.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tslStep3.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
            this.tslStep3.Name = "tslStep3";
            this.tslStep3.Size = new System.Drawing.Size(16, 24);
            this.tslStep3.Tag = "SPACER";
            // 
            // tsbStep4
            // 
            this.tsbStep4.BackColor = System.Drawing.SystemColors.Control;
            this.tsbStep4.CheckOnClick = true;
            this.tsbStep4.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbStep4.ForeColor = System.Drawing.Color.Transparent;
            this.tsbStep4.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Step4Icon_INACTIVE;
            this.tsbStep4.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbStep4.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
            this.tsbStep4.Name = "tsbStep4";
            this.tsbStep4.Size = new System.Drawing.Size(29, 32);
            this.tsbStep4.Tag = "PAGE_MODELS";
            // 
            // tslStep4
            // 
            this.tslStep4.AutoSize = false;
            this.tslStep4.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SpacerGray;
            this.tslStep4.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tslStep4.Margin = new System.Windows.Forms.Padding(-4, 0, 0, 0);
            this.tslStep4.Name = "tslStep4";
            this.tslStep4.Size = new System.Drawing.Size(16, 24);
            this.tslStep4.Tag = "SPACER";
            // 
            // tsbStep5
            // 
            this.tsbStep5.BackColor = System.Drawing.SystemColors.Control;
            this.tsbStep5.CheckOnClick = true;
            this.tsbStep5.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbStep5.ForeColor = System.Drawing.Color.Transparent;
            this.tsbStep5.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Run_INACTIVE;
            this.tsbStep5.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbStep5.Margin = new System.Windows.Forms.Padding(-6, 0, 0, 0);
            this.tsbStep5.Name = "tsbStep5";
            this.tsbStep5.Size = new System.Drawing.Size(29, 32);
            this.tsbStep5.Tag = "PAGE_PLAYER";
            // 
            // tsbSettings
            // 
            this.tsbSettings.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.tsbSettings.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbSettings.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiSearch,
            this.toolStripTextBoxSearch,
            this.toolStripMenuItem1,
            this.tsiSettings,
            this.toolStripMenuItem2,
            this.tsiSwitchLicense,
            this.tsiReleaseLicense,
            this.toolStripMenuItem3,
            this.tsiHelp,
            this.toolStripMenuItem4,
            this.tsiAbout});
            this.tsbSettings.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Tools;
            this.tsbSettings.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbSettings.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbSettings.Margin = new System.Windows.Forms.Padding(0, 0, 0, 1);
            this.tsbSettings.Name = "tsbSettings";
            this.tsbSettings.Size = new System.Drawing.Size(35, 31);
            this.tsbSettings.Text = "tsbSettings";
            this.tsbSettings.ToolTipText = "Tools and Settings";
            this.tsbSettings.ButtonClick += new System.EventHandler(this.TsbSettings_ButtonClick);
            this.tsbSettings.DropDownOpening += new System.EventHandler(this.TsbSettings_DropDownOpening);
            // 
            // tsiSearch
            // 
            this.tsiSearch.Image = ((System.Drawing.Image)(resources.GetObject("tsiSearch.Image")));
            this.tsiSearch.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiSearch.Name = "tsiSearch";
            this.tsiSearch.ShortcutKeys = System.Windows.Forms.Keys.F2;
            this.tsiSearch.Size = new System.Drawing.Size(267, 26);
            this.tsiSearch.Text = "Search in current panel";
            // 
            // toolStripTextBoxSearch
            // 
            this.toolStripTextBoxSearch.BackColor = System.Drawing.SystemColors.Info;
            this.toolStripTextBoxSearch.Name = "toolStripTextBoxSearch";
            this.toolStripTextBoxSearch.Size = new System.Drawing.Size(140, 27);
            this.toolStripTextBoxSearch.ToolTipText = "Press ENTER or F3 to search next";
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(264, 6);
            // 
            // tsiSettings
            // 
            this.tsiSettings.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Tools;
            this.tsiSettings.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiSettings.Name = "tsiSettings";
            this.tsiSettings.Size = new System.Drawing.Size(267, 26);
            this.tsiSettings.Text = "Settings";
            this.tsiSettings.Click += new System.EventHandler(this.SettingsToolStripMenuItem_Click);
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(264, 6);
            // 
            // tsiSwitchLicense
            // 
            this.tsiSwitchLicense.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiLicenseBasic,
            this.tsiLicenseStandard,
            this.tsiLicenseAdvanced});
            this.tsiSwitchLicense.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SwitchLicense;
            this.tsiSwitchLicense.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiSwitchLicense.Name = "tsiSwitchLicense";
            this.tsiSwitchLicense.Size = new System.Drawing.Size(267, 26);
            this.tsiSwitchLicense.Text = "Switch License";
            // 
            // tsiLicenseBasic
            // 
            this.tsiLicenseBasic.Name = "tsiLicenseBasic";
            this.tsiLicenseBasic.Size = new System.Drawing.Size(158, 26);
            this.tsiLicenseBasic.Text = "Basic";
            this.tsiLicenseBasic.Click += new System.EventHandler(this.TsiLicenseBasic_Click);
            // 
            // tsiLicenseStandard
            // 
            this.tsiLicenseStandard.Name = "tsiLicenseStandard";
            this.tsiLicenseStandard.Size = new System.Drawing.Size(158, 26);
            this.tsiLicenseStandard.Text = "Standard";
            this.tsiLicenseStandard.Click += new System.EventHandler(this.TsiLicenseStandard_Click);
            // 
            // tsiLicenseAdvanced
            // 
            this.tsiLicenseAdvanced.Name = "tsiLicenseAdvanced";
            this.tsiLicenseAdvanced.Size = new System.Drawing.Size(158, 26);
            this.tsiLicenseAdvanced.Text = "Advanced";
            this.tsiLicenseAdvanced.Click += new System.EventHandler(this.TsiLicenseAdvanced_Click);
            // 
            // tsiReleaseLicense
            // 
            this.tsiReleaseLicense.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.LicenseRemove;
            this.tsiReleaseLicense.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiReleaseLicense.Name = "tsiReleaseLicense";
            this.tsiReleaseLicense.Size = new System.Drawing.Size(267, 26);
            this.tsiReleaseLicense.Text = "Release License";
            this.tsiReleaseLicense.Click += new System.EventHandler(this.TsiReleaseLicense_Click);
            // 
            // toolStripMenuItem3
            // 
            this.toolStripMenuItem3.Name = "toolStripMenuItem3";
            this.toolStripMenuItem3.Size = new System.Drawing.Size(264, 6);
            // 
            // tsiHelp
            // 
            this.tsiHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.tsiHelp.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiHelp.Name = "tsiHelp";
            this.tsiHelp.Size = new System.Drawing.Size(267, 26);
            this.tsiHelp.Text = "Help";
            this.tsiHelp.Click += new System.EventHandler(this.TsiHelp_Click);
            // 
            // toolStripMenuItem4
            // 
            this.toolStripMenuItem4.Name = "toolStripMenuItem4";
            this.toolStripMenuItem4.Size = new System.Drawing.Size(264, 6);
            // 
            // tsiAbout
            // 
            this.tsiAbout.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about2;
            this.tsiAbout.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsiAbout.Name = "tsiAbout";
            this.tsiAbout.Size = new System.Drawing.Size(267, 26);
            this.tsiAbout.Text = "About...";
            this.tsiAbout.Click += new System.EventHandler(this.AboutToolStripMenuItem_Click);
            // 
            // tsbSubConfig
            // 
            this.tsbSubConfig.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.tsbSubConfig.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbSubConfig.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SubConfigPlay_16;
            this.tsbSubConfig.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbSubConfig.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbSubConfig.Name = "tsbSubConfig";
            this.tsbSubConfig.Size = new System.Drawing.Size(30, 29);
            this.tsbSubConfig.Text = "toolStripDropDownButton1";
            this.tsbSubConfig.ToolTipText = "Switch to configurable subassembly";
            this.tsbSubConfig.DropDownClosed += new System.EventHandler(this.tsbSubConfig_DropDownClosed);
            this.tsbSubConfig.DropDownOpening += new System.EventHandler(this.tsbSubConfig_DropDownOpening);
            // 
            // tsbPackAndGo
            // 
            this.tsbPackAndGo.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right;
            this.tsbPackAndGo.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbPackAndGo.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.empty_box_16;
            this.tsbPackAndGo.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None;
            this.tsbPackAndGo.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbPackAndGo.Name = "tsbPackAndGo";
            this.tsbPackAndGo.Size = new System.Drawing.Size(29, 29);
            this.tsbPackAndGo.Text = "Pack & Go";
            this.tsbPackAndGo.ToolTipText = "Pack and Go";
            this.tsbPackAndGo.Click += new System.EventHandler(this.tsbPackAndGo_Click);
            // 
            // MyEdgeBarControl
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoSize = true;
            this.BackColor = System.Drawing.SystemColors.Window;
            this.Controls.Add(this.WizardPageContainer);
            this.Controls.Add(this.HeaderPanel);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "MyEdgeBarControl";
            this.Size = new System.Drawing.Size(436, 634);
            this.ToolTip = "Design Configurator";
            this.AfterInitialize += new System.EventHandler(this.MyEdgeBarControl_AfterInitialize);
            this.Load += new System.EventHandler(this.MyEdgeBarControl_Load);
            this.KeyDown += new System.Windows.Forms.KeyEventHandler(this.MyEdgeBarControl_KeyDown);
            this.toolStrip1.ResumeLayout(false);
            this.toolStrip1.PerformLayout();
            this.HeaderPanel.ResumeLayout(false);
            this.HeaderPanel.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }
        #endregion
    }
}
