/*
 * Runs the Design Configurator pane in the Solid Edge edge bar: a five-step wizard toolbar,
 * licensing, highlight and select-set helpers, storage of the rule data model in the assembly
 * document, and a public API for other callers. Setup starts either from the first page selection,
 * which is marshalled onto the UI thread, or from InitByDoc, InitByPage or InitAsWorker; each of
 * these goes through InitEnvironment, which creates settings and actions and a fresh DataModel,
 * then sets up license, language and preferences. LoadPages builds the WizardManager with pages
 * keyed PAGE_ASM to PAGE_PLAYER, and UpdateTabUI keeps step buttons, step icons and the search box
 * in line with the current page. The model in _data is read from and written to document storage
 * under the name "DesignConfig". LockEvents makes the page and save handlers return early, and
 * EdgeBarDispose unhooks events and releases the COM references.
 */
using AddInStorage;
using Microsoft.Win32;
using Newtonsoft.Json;
using GardeFen.BaseAddin;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using UnitOfMeasureAngleReadoutConstants = SolidEdge.Constant.Interop.UnitOfMeasureAngleReadoutConstants;
using UnitOfMeasureLengthReadoutConstants = SolidEdge.Constant.Interop.UnitOfMeasureLengthReadoutConstants;

namespace GardeFen.DesignConfigAddin
{
	public partial class MyEdgeBarControl : GardeFen.BaseAddin.EdgeBarControl
	{
		/// <summary>
		/// Cast to SolidEdgeCommandConstants and passed to SEApp.StartCommand by
		/// EditAssemblyInPlace, after the target occurrence has been placed in the select set.
		/// </summary>
		private const int EditInPlaceCommandId = 57872;

		/// <summary>
		/// Each text is looked up through LanguageManager.LNG by key, with the English string as
		/// fallback. Most tooltips copy the text just set, so this must run after SwitchLanguage,
		/// as InitializeLanguage does, to pick up the new locale.
		/// </summary>
		private void Translate()
		{
			tsbPackAndGo.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbPackAndGo", "Pack and Go");
			tsbPackAndGo.ToolTipText = tsbPackAndGo.Text;
			tsbSubConfig.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbSubConfig", "Switch to configurable subassembly");
			tsbSubConfig.ToolTipText = tsbSubConfig.Text;
			tsbSettings.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbSettings", "Tools and Settings");
			tsbSettings.ToolTipText = tsbSettings.Text;

			tsiSearch.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsiSearch", "Search");
			tsiSearch.ToolTipText = tsiSearch.Text;
			toolStripTextBoxSearch.ToolTipText = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsiSearchTip", "Press ENTER or F3 to search next");

			tsiSettings.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsiSettings", "Settings");
			tsiSettings.ToolTipText = tsiSettings.Text;
			tsiAbout.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsiAbout", "About");
			tsiAbout.ToolTipText = tsiAbout.Text;

			tslSteps.Text = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tslSteps", "Steps");
			tslSteps.ToolTipText = tslSteps.Text;

			tsiReleaseLicense.Text = CommonStrings.License_Release;
			tsiReleaseLicense.ToolTipText = tsiReleaseLicense.Text;
			tsiSwitchLicense.Text = CommonStrings.License_Switch;
			tsiSwitchLicense.ToolTipText = tsiSwitchLicense.Text;
			tsiLicenseBasic.Text = CommonStrings.License_Basic;
			tsiLicenseStandard.Text = CommonStrings.License_Standard;
			tsiLicenseAdvanced.Text = CommonStrings.License_Advanced;
			tsiHelp.Text = CommonStrings.Help;

			tsbStep1.ToolTipText = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbStep1", "Select models");
			tsbStep2.ToolTipText = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbStep2", "Collect fields");
			tsbStep3.ToolTipText = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbStep3", "Create rules");
			tsbStep4.ToolTipText = GardeFen.Managers.LanguageManager.LNG("myEdgeBarControl_tsbStep4", "Apply actions");
			tsbStep5.ToolTipText = CommonStrings.Play;
		}

		#region Public Properties

		public AppSettings Settings
		{
			get
			{
				return _appSettings;
			}
		}

		public SolidEdge.Framework.Interop.Application SEApp
		{
			get
			{
				return _seApp;
			}
		}

		public SolidEdge.Assembly.Interop.AssemblyDocument AsmDoc
		{
			get
			{
				return _asmDoc;
			}
		}
		public SolidEdge.Assembly.Interop.Occurrence AsmOcc
		{
			get
			{
				return _asmOcc;
			}
		}
		/// <summary>
		/// Cached on first read; an empty cache makes the getter recompute it from _asmDoc.FullName
		/// with non-printable characters stripped. PackAndGo and DoPackAndGo clear both caches
		/// before reading them.
		/// </summary>
		public string AsmPath
		{
			get
			{
				if (string.IsNullOrEmpty(_AsmPath))
					_AsmPath = Path.GetDirectoryName(_asmDoc.FullName.StripNonPrintableCharacters());
				return _AsmPath;
			}
		}
		/// <summary>
		/// Uses the same lazy cache rule as AsmPath, but keeps only the file name part of the
		/// document path.
		/// </summary>
		public string AsmFile
		{
			get
			{
				if (string.IsNullOrEmpty(_AsmFile))
					_AsmFile = Path.GetFileName(_asmDoc.FullName.StripNonPrintableCharacters());
				return _AsmFile;
			}
		}

		public DataModel Data
		{
			get
			{
				return _data;
			}
		}

		public ImageList ImageList
		{
			get
			{
				return MainImageList;
			}
		}
		public ActionManager Actions
		{
			get
			{
				return _actionManager;
			}
		}
		public SystemIconsImageList SystemImageList
		{
			get
			{
				return _sysIcons;
			}
		}
		/// <summary>
		/// Created on first access through GetCompilerService and reused after that, until
		/// EdgeBarDispose disposes it.
		/// </summary>
		public ExpressCompiler Compiler
		{
			get
			{
				return GetCompilerService();
			}
		}

		/// <summary>
		/// Null until LoadPages has created the WizardManager.
		/// </summary>
		public IWizardPage<MyEdgeBarControl> CurrentPage
		{
			get
			{
				return _Pages != null ? _Pages.CurrentPage : null;
			}
		}

		public bool IsWorkerMode
		{
			get
			{
				return _workerMode;
			}
		}

		/// <summary>
        /// True if current assembly is in in-place editing for a subconfiguration
        /// </summary>
		public bool IsSubConfig
		{
			get
			{
				return _asmDoc != null ? _asmDoc.InPlaceActivated : false;
			}
		}

		public ModelRunContext RunnerContext
		{
			get
			{
				return _runnerContext;
			}
		}

		public ExpressRunner CurrentRunner
		{
			get
			{
				return _currentRunner;
			}
		}

		public bool IsConfigRunning
		{
			get
			{
				return CurrentRunner != null && CurrentRunner.IsRunning;
			}
		}

		/// <summary>
		/// A new context is built on each read from the current application, document and
		/// occurrence. It carries a callback that sets LockEvents, so code that receives the
		/// context can switch event suppression on and off.
		/// </summary>
		public SolidEdgeUtil.SolidEdgeContext KeyContext
		{
			get
			{
				return new SolidEdgeUtil.SolidEdgeContext(_seApp, _asmDoc, _asmOcc, new Action<bool>((bool flag) => { LockEvents = flag; }));
			}
		}

		public IWin32Window Window
		{
			get
			{
				return GardeFen.DesignConfigAddin.SolidEdgeUtil.SolidEdgeWindow(_seApp);
			}
		}

		/// <summary>
		/// The integer value of the AddinLicense enum. TierLevel0Based subtracts one from it, so an
		/// enum value of 2 gives 1-based tier 2 and 0-based tier 1.
		/// </summary>
		public int TierLevel1Based
		{
			get
			{
				return (int)AddinLicense;
			}
		}

		public int TierLevel0Based
		{
			get
			{
				return TierLevel1Based - 1;
			}
		}

		/// <summary>
		/// Compares licenses by their enum integer values, so the result depends on the enum's
		/// declaration order.
		/// </summary>
		public bool LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType lic)
		{
			return ((int)AddinLicense) >= ((int)lic);
		}

		public bool LicenseLessTo(AILicenseManager.ELicenseType lic)
		{
			return ((int)AddinLicense) < ((int)lic);
		}

		/// <summary>
		/// True only when the license enum's integer value is 1, because TierLevel0Based is that
		/// value minus one.
		/// </summary>
		public bool IsBasicTier0License()
		{
			return TierLevel0Based == 0;
		}
		#endregion

		#region Constructor / Dispose

		/// <summary>
		/// The action manager and system icon list are created before InitializeComponent, so they
		/// already exist when the designer code runs.
		/// </summary>
		public MyEdgeBarControl()
		{
			_actionManager = new ActionManager();
			_sysIcons = new SystemIconsImageList();
			components = null;

			SolidEdgeAddIn.LogDebug("Creating MyEdgeBarControl.");
			InitializeComponent();

			System.Windows.Forms.Application.EnableVisualStyles();

			// These page events are removed again in EdgeBarDispose.
			PageSelected += MyEdgeBarControl_PageSelected;
			PageUnSelected += MyEdgeBarControl_PageUnSelected;
			PageLostFocus += MyEdgeBarControl_PageLostFocus;
		}

		/// <summary>
		/// Tears down in a fixed order: highlight set, compiler, settings, icons, actions and
		/// pages, then event handlers, then the COM references to occurrence, document and
		/// application. Each step has its own empty catch, so one failing release does not stop the
		/// ones after it.
		/// </summary>
		private void EdgeBarDispose()
		{
			SolidEdgeAddIn.LogDebug("MyEdgeBarControl: EdgeBarDispose.");

			// If teardown starts while _PageSelected is still building the UI, one round of
			// message pumping runs first.
			if (IsUserInterfaceRendering)
			{
				SystemUtil.Debug("EdgeBarDispose called while UI is initializing.");
				DoEvents();
			}

			try
			{
				if (_hlSet != null)
				{
					RemoveHighlight();
					_hlSet = null;
					_highlightSetBackup = null;
				}
			}
			catch
			{
			}

			try
			{
				if (_compiler != null)
				{
					_compiler.SaveVarWatcherOptions();
					_compiler.Dispose();
					_compiler = null;
				}
			}
			catch
			{
			}

			// releasing
			try
			{
				// Settings are written on a thread-pool task, and the field is cleared only inside
				// that task, after the write completes.
				if (_appSettings != null)
				{
					// store UI prefs in background when closing...
					Task.Run(() => {
						_appSettings.WriteToUserSettings();
						_appSettings = null;
					});
				}
			}
			catch
			{
			}
			try
			{
				if (_sysIcons != null)
				{
					_sysIcons.Dispose();
					_sysIcons = null;
				}
			}
			catch
			{
			}

			try
			{
				if (_actionManager != null)
				{
					_actionManager.Dispose();
					_actionManager = null;
				}
			}
			catch
			{
			}

			try
			{
				if (_Pages != null)
				{
					_Pages.EnterPage -= Pages_EnterPage;
					_Pages.Dispose();
					_Pages = null;
				}
			}
			catch
			{
			}
			// _actionManager is cleared again here because the disposal block above leaves it set
			// if Dispose throws.
			_actionManager = null;
			_data = null;
			_runnerContext = null;
			_currentRunner = null;

			PageSelected -= MyEdgeBarControl_PageSelected;
			PageUnSelected -= MyEdgeBarControl_PageUnSelected;
			PageLostFocus -= MyEdgeBarControl_PageLostFocus;

			tsbStep1.CheckedChanged -= ToolStripButtonStepN_CheckedChanged;
			tsbStep2.CheckedChanged -= ToolStripButtonStepN_CheckedChanged;
			tsbStep3.CheckedChanged -= ToolStripButtonStepN_CheckedChanged;
			tsbStep4.CheckedChanged -= ToolStripButtonStepN_CheckedChanged;
			tsbStep5.CheckedChanged -= ToolStripButtonStepN_CheckedChanged;

			// The COM references are released last, after every helper that might still use them
			// has been disposed.
			try
			{
				if (_asmOcc != null) Marshal.ReleaseComObject(_asmOcc);
				_asmOcc = null;
			}
			catch
			{
			}
			try
			{
				if (_asmDoc != null) Marshal.ReleaseComObject(_asmDoc);
				_asmDoc = null;
			}
			catch
			{
			}
			try
			{
				if (_seApp != null) Marshal.ReleaseComObject(_seApp);
				_seApp = null;
			}
			catch
			{
			}
		}

		/// <summary>
		/// Collects, waits for pending finalizers, then collects again, so that objects freed by
		/// those finalizers are reclaimed in the second pass. _PageUnSelected calls this each time
		/// it runs.
		/// </summary>
		public void GarbageCollect()
		{
			GC.Collect();
			GC.WaitForPendingFinalizers();
			GC.Collect();
		}

		/// <summary>
		/// Asks the inter-document update service for the files it lists, opens each one through
		/// GetDocumentFromFile, and closes without saving each document the helper reports as
		/// activated. DelayCompute stays on the whole time and is switched off in finally, even if
		/// a file fails.
		/// </summary>
		private void DoDebug()
		{
			SEApp.DelayCompute = true;
			try
			{
				Array filesArr = Array.CreateInstance(typeof(string), 0);
				// filesArr starts as an empty string array; GetFilesToUpdate fills it through the
				// out parameter.
				AsmDoc.InterDocumentUpdate.GetFilesToUpdate(out filesArr, Type.Missing);
				foreach (string file in filesArr)
				{
					SolidEdgeDocument innerDoc;
					bool bActivated;
					innerDoc = GardeFen.DesignConfigAddin.SolidEdgeUtil.GetDocumentFromFile(SEApp, file, GardeFen.DesignConfigAddin.SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing, out bActivated);
					if (bActivated)
						innerDoc.Close(false);
				}
			}
			finally
			{
				SEApp.DelayCompute = false;
			}
		}
		#endregion

		#region Event Handlers

		/// <summary>
		/// Takes the document that the base control was created for. _asmDoc stays null when that
		/// document is not an assembly, and _seApp stays null when there is no document.
		/// </summary>
		private void MyEdgeBarControl_AfterInitialize(object sender, EventArgs e)
		{
			SolidEdgeAddIn.LogDebug("MyEdgeBarControl: AfterInitialize event.");

			SolidEdgeDocument doc = Document;
			_seApp = doc != null ? doc.Application : null;
			_asmDoc = doc as SolidEdge.Assembly.Interop.AssemblyDocument;
		}

		/// <summary>
		/// A horizontal DPI of 100 or more counts as high DPI. For example, at 144 DPI the control
		/// is scaled by 144/96 = 1.5, uses a 9 pt font, and gets 24-pixel images and a 32x32
		/// toolbar image size. Below 100 DPI only the 8 pt font is set.
		/// </summary>
		private void MyEdgeBarControl_Load(object sender, EventArgs e)
		{
			SolidEdgeAddIn.LogDebug("MyEdgeBarControl: Load event.");
			try
			{
				SizeF dpiSize = GraphicUtil.GetDPISize(this);
				IsHighDPIMode = dpiSize.Width >= 100.0f;
				CurrentDPI = dpiSize.Width;

				if (this.IsHighDPIMode)
				{
					SizeF NewScale = new SizeF(dpiSize.Width / 96.0f, dpiSize.Height / 96.0f);

					this.Font = new Font(SystemFonts.DefaultFont.FontFamily, 9.0f, FontStyle.Regular);

					this.Scale(NewScale);

					UIUtil.ResizeImageList(MainImageList, 24);
					this.toolStrip1.ImageScalingSize = new Size(32, 32);
				}
				else
				{
					this.Font = new Font(SystemFonts.DefaultFont.FontFamily, 8.0f, FontStyle.Regular);
				}

				((ToolStripDropDownMenu)tsiSwitchLicense.DropDown).ShowImageMargin = false;
				((ToolStripDropDownMenu)tsiSwitchLicense.DropDown).ShowCheckMargin = true;

				Invalidate();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void MyEdgeBarControl_PageLostFocus(object sender, EventArgs e)
		{
			ClearHighlight();
		}

		/// <summary>
		/// Only sets the selected flag and schedules _PageSelected; the real work runs later on the
		/// UI thread through BeginInvoke. Returns early while unloading or while LockEvents is set.
		/// </summary>
		private void MyEdgeBarControl_PageSelected(object sender, EventArgs e)
		{
			try
			{
				if (IsEdgeBarPageUnloading)
					return;
				if (LockEvents)
					return;
				_pageIsSelected = true;
				if (!_pageInitialized)
				{
					// The first selection waits 500 ms on a timer task before posting
					// _PageSelected. Later selections post it at once.
					Task.Delay(new TimeSpan(0, 0, 0, 0, 500)).ContinueWith(o => {
						BeginInvoke((MethodInvoker)_PageSelected);
					});
				}
				else BeginInvoke((MethodInvoker)_PageSelected);
			}
            catch (Exception exc)
            {
                UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// On the first call this sets up the whole pane: license, environment, pages, then enable
		/// or disable. Later calls only restore the highlight saved by BackupHighLight.
		/// IsUserInterfaceRendering is true during the call and reset in finally, and
		/// EdgeBarDispose checks it.
		/// </summary>
		private void _PageSelected()
		{
			SolidEdgeAddIn.LogDebug("MyEdgeBarControl: PageSelected event.");
			IsUserInterfaceRendering = true;
			try
			{
				
				// _pageInitialized is set before the setup steps run, so a failed setup is not
				// retried on the next selection.
				if (_pageInitialized)
				{
					RestoreHighLight();
					return;
				}

				_pageInitialized = true;
				
				UIUtil.FixRegisterTextboxEdit();
				// The basic license is set when its token exists, but InitEnvironment then calls
				// InitializeLicense, which assigns AddinLicense again.
				if (IsBasicLicenseTokenAvailable())
				{
					AddinLicense = AILicenseManager.ELicenseType.basic;
				}

				InitEnvironment();
				if (IsEdgeBarPageUnloading)
					return;

				// load edgebar pages
				LoadPages();
				if (IsEdgeBarPageUnloading)
					return;

				if (IsEdgeBarPageUnloading)
					return;

				// An unlicensed state disables the whole control and shows _license_error, which
				// InitializeLicense fills in.
				if (AddinLicense == AILicenseManager.ELicenseType.unlicensed)
				{
					EnableDisableAddin(false, _license_error);
					Enabled = false;
				}
				else
				{
					EnableDisableAddin(true, "");
					Enabled = true;
				}

				_addinInitialized = true;
				
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
			finally
			{
				IsUserInterfaceRendering = false;
			}
		}

		/// <summary>
		/// Only acts on a selected-to-unselected transition, tracked in _pageIsSelected, so
		/// repeated unselect events post _PageUnSelected only once.
		/// </summary>
		private void MyEdgeBarControl_PageUnSelected(object sender, EventArgs e)
		{
			try
			{
				if (IsEdgeBarPageUnloading)
					return;
				if (LockEvents)
					return;

				if (!_pageIsSelected)
					return;
				_pageIsSelected = false;

				BeginInvoke((MethodInvoker)_PageUnSelected);
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// Saves the current highlight items and clears the display, so that the next _PageSelected
		/// can draw them again. Errors are ignored, and garbage collection runs in finally either
		/// way.
		/// </summary>
		private void _PageUnSelected()
		{
			SolidEdgeAddIn.LogDebug("MyEdgeBarControl: PageUnselected event.");

			try
			{
				if (AddInActive)
				{
					BackupHighLight();
					ClearHighlight();
				}
			}
			catch (Exception)
			{
			}
			finally
			{
				GarbageCollect();
			}
		}

		#endregion

		#region EdgeBar Pages

		/// <summary>
		/// Builds the toolbar handlers and the wizard pages once, inside
		/// SuspendLayout/ResumeLayout. The step buttons' CheckedChanged handlers are attached here
		/// and removed in EdgeBarDispose.
		/// </summary>
		private void LoadPages()
		{
			try
			{
				// panel
				Update();
				WizardPageContainer.Update();
				SuspendLayout();

				if (IsEdgeBarPageUnloading)
					return;

				// The control stays disabled when no license is held, even though the pages are
				// still built.
				Enabled = AddinLicense != AILicenseManager.ELicenseType.unlicensed;

				// Set the renderer for the toolbar strip.
				this.toolStrip1.Renderer = new UIUtil.ToolStripRendererEx(Color.Transparent);

				// events on steps
				tsbStep1.CheckedChanged += new System.EventHandler(this.ToolStripButtonStepN_CheckedChanged);
				tsbStep2.CheckedChanged += new System.EventHandler(this.ToolStripButtonStepN_CheckedChanged);
				tsbStep3.CheckedChanged += new System.EventHandler(this.ToolStripButtonStepN_CheckedChanged);
				tsbStep4.CheckedChanged += new System.EventHandler(this.ToolStripButtonStepN_CheckedChanged);
				tsbStep5.CheckedChanged += new System.EventHandler(this.ToolStripButtonStepN_CheckedChanged);

				// events on search box
				toolStripTextBoxSearch.KeyDown += new System.Windows.Forms.KeyEventHandler(this.ToolStripTextBoxSearch_KeyDown);

				// pages
				_Pages = new WizardManager<MyEdgeBarControl>(WizardPageContainer, this);
				if (IsEdgeBarPageUnloading)
					return;

				// Pages are added in step order, and their keys match the step button Tags that
				// UpdateTabUI and ToolStripButtonStepN_CheckedChanged compare with the current
				// page tag.
				_Pages.AddPage(new GardeFen.DesignConfigAddin.WizardPages.ucPageAssembly(), "PAGE_ASM");
				_Pages.AddPage(new GardeFen.DesignConfigAddin.WizardPages.ucPageInputs(), "PAGE_INPUTS");
				_Pages.AddPage(new GardeFen.DesignConfigAddin.WizardPages.ucPageRules(), "PAGE_RULES");
				_Pages.AddPage(new GardeFen.DesignConfigAddin.WizardPages.ucPageModels(), "PAGE_MODELS");
				_Pages.AddPage(new GardeFen.DesignConfigAddin.WizardPages.ucPagePlayer(), "PAGE_PLAYER");

				// events
				_Pages.EnterPage += Pages_EnterPage;
			}
			catch (Exception exc)
			{
				if (IsEdgeBarPageUnloading)
					return;
				UIUtil.ShowExceptionDialog(Window, exc);
			}
			finally
			{
				ResumeLayout();
			}
		}

		#endregion

		#region Initialization Methods

		/// <summary>
		/// A null document throws inside the try, so it ends in the exception dialog rather than
		/// reaching the caller. _asmDoc becomes null for a non-assembly document.
		/// </summary>
		public void InitByDoc(SolidEdgeDocument doc)
		{
			try
			{
				if (doc == null)
					throw new ArgumentNullException();

				_asmDoc = doc as SolidEdge.Assembly.Interop.AssemblyDocument;
				_seApp = doc.Application;
				InitByPage();
            }
            catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// Runs only once, guarded by _addinInitialized. InitEnvironment installs an empty model,
		/// which LoadDataModelFromStorage(false) then replaces only when storage holds one.
		/// </summary>
		public void InitByPage()
		{
			try
			{
				if (_addinInitialized) return;

				InitEnvironment();

				LoadDataModelFromStorage(false);

				_addinInitialized = true;
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// Loads the rules of a sub-assembly occurrence without any UI. Returns false with a
		/// message when the occurrence is missing, no model is stored for its file, or the model
		/// upgrade fails; on success it marks the control as initialized and in worker mode.
		/// </summary>
		public bool InitAsWorker(SolidEdge.Assembly.Interop.AssemblyDocument asm, SolidEdge.Assembly.Interop.Occurrence occ, out string outErrors)
		{
			outErrors = string.Empty;

			if (occ == null)
			{
				outErrors = "InitAsWorker: Missing occurrence";
				return false;
			}

			_asmDoc = asm;
			_asmOcc = occ;
			_seApp = asm.Application;

			// we need settings and licensing
			InitEnvironment();

			//load rules for this assembly...
			_data = StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", occ.OccurrenceFileName);
			if (_data == null)
			{
				outErrors = "Cannot load datamodel from storage.";
				return false;
			}
			// In worker mode the main-assembly entry is re-keyed to the occurrence key, so lookups
			// go to the occurrence and not to the top assembly.
			var mainModelInfo = _data.GetModelByKey("$MAINASMKEY$");
			if (mainModelInfo != null)
			{
				mainModelInfo.Refkey = "$MAINOCCKEY$";
			}
			if (_data.DraftModels == null)  // add draft artifacts...
				_data.DraftModels = new List<ModelInfo>();

			// Worker runs get IDs filled in for entries that lack them and have every breakpoint
			// removed before the upgrade step.
			_data.AssignMissingIDS();
			_data.RemoveAllBreakpoints();

			bool bModelUpdated;
			string WarningMessage;
			bModelUpdated = this.UpdateDataModel(out WarningMessage);
			if (!bModelUpdated)
			{
				outErrors = WarningMessage;
				return false;
			}

			// final housekeeping
			_addinInitialized = true;
			_workerMode = true;

			return true;
		}

		/// <summary>
		/// The order matters: settings exist before actions are initialized, the model is reset to
		/// empty, and license, language and preferences follow. Each of the later steps first
		/// checks for unloading, and exceptions are shown only when the pane is not unloading.
		/// </summary>
		private void InitEnvironment()
		{
			try
			{
				if (_appSettings == null)
					_appSettings = new AppSettings();

				if (_actionManager != null)
					_actionManager.InitializeAllActions(this);

				// Replaces any model already loaded, so callers that need stored rules must load
				// them after this call.
				_data = new DataModel();

				if (IsEdgeBarPageUnloading)
					return;

				InitializeLicense();
				if (IsEdgeBarPageUnloading)
					return;

				InitializeLanguage();
				if (IsEdgeBarPageUnloading)
					return;

				InitializePreferences();
			}
			catch (Exception exc)
			{
				if (IsEdgeBarPageUnloading)
					return;
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// Starts from Solid Edge's default user language ID. A non-numeric or missing value leaves
		/// locale at 0, and a language override in settings replaces the ID entirely. Toolbar texts
		/// and, if it exists, the compiler are translated again.
		/// </summary>
		public void InitializeLanguage()
		{
			int locale = 0;
			object obj = null;
			_seApp.GetGlobalParameter(global::SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID, ref obj);
			if (obj != null)
				int.TryParse(obj.ToString(), out locale);

			if (_appSettings.LanguageOverride)
			{
				locale = GardeFen.Managers.LanguageManager.GetLocaleIdFromEnum(_appSettings.LanguageSelected);
			}

			GardeFen.Managers.LanguageManager.SwitchLanguage(locale, _appSettings.LanguageDebug, _appSettings.LanguageToken);
			Translate();

			if (_compiler != null)
			{
				_compiler.Translate();
			}
		}

		/// <summary>
		/// Reads the Solid Edge color scheme into Settings and picks header colors. Then it reads
		/// the document's length and angle units; if they cannot be read it keeps millimeters and
		/// degrees.
		/// </summary>
		public void InitializePreferences()
		{
			object obj = null;
			_seApp.GetGlobalParameter(global::SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalApplicationColorScheme, ref obj);
			if (obj != null)
			{
				Settings.SetTheme(obj.ToString());
			}
			// Both dark schemes use the dark header colors and are stored as Black. The three
			// other listed schemes use the white header colors, and any scheme not listed leaves
			// the colors unchanged.
			switch (Settings.Theme)
			{
				case SE_Theme.Black:
				case SE_Theme.Office_2016_Dark_Gray:
					{
						Const.Header_Background_Color = Const.Header_Background_Color_DarkTheme;
						Const.Header_Foreground_Color = Const.Header_Foreground_Color_DarkTheme;
						Settings.Theme = SE_Theme.Black;
						break;
					}
					
				case SE_Theme.DarkGray:
					Const.Header_Background_Color = Const.Header_Background_Color_WhiteTheme;
					Const.Header_Foreground_Color = Const.Header_Foreground_Color_WhiteTheme;
					break;
				case SE_Theme.LightGray:
					Const.Header_Background_Color = Const.Header_Background_Color_WhiteTheme;
					Const.Header_Foreground_Color = Const.Header_Foreground_Color_WhiteTheme;
					break;
				case SE_Theme.White:
				case SE_Theme.Office_2016_White:
					Const.Header_Background_Color = Const.Header_Background_Color_WhiteTheme;
					Const.Header_Foreground_Color = Const.Header_Foreground_Color_WhiteTheme;
					break;
			}

			UnitOfMeasureLengthReadoutConstants eUnitLen = UnitOfMeasureLengthReadoutConstants.seLengthMillimeter;
			UnitOfMeasureAngleReadoutConstants eUnitAng = UnitOfMeasureAngleReadoutConstants.seAngleDegree;
			try
			{
				// UnitsOfMeasure item 1 is read as the length unit and item 2 as the angle unit; a
				// failure on either keeps the defaults set above.
				SolidEdge.Framework.Interop.UnitOfMeasure lenunit = _asmDoc.UnitsOfMeasure.Item(1);
				eUnitLen = (UnitOfMeasureLengthReadoutConstants)lenunit.Units;
				SolidEdge.Framework.Interop.UnitOfMeasure angunit = _asmDoc.UnitsOfMeasure.Item(2);
				eUnitAng = (UnitOfMeasureAngleReadoutConstants)angunit.Units;
			}
			catch (Exception)
			{
				;
			}

			// Meters, centimeters and inches map directly; every other length unit, feet included,
			// falls back to millimeters.
			switch (eUnitLen)
			{
				case UnitOfMeasureLengthReadoutConstants.seLengthMeter:
					Settings.SetUOMLength(SE_UOM_Length.Meters);
					break;
				case UnitOfMeasureLengthReadoutConstants.seLengthCentimeter:
					Settings.SetUOMLength(SE_UOM_Length.Centimeters);
					break;
				case UnitOfMeasureLengthReadoutConstants.seLengthInch:
					Settings.SetUOMLength(SE_UOM_Length.Inches);
					break;
				default:
					Settings.SetUOMLength(SE_UOM_Length.Millimeters);
					break;
			}

			// An angle unit with integer value 0 maps to radians; any other value maps to degrees.
			switch (eUnitAng)
			{
				case 0:
					Settings.SetUOMAngle(SE_UOM_Angle.Radiants);
					break;
				default:
					Settings.SetUOMAngle(SE_UOM_Angle.Degrees);
					break;
			}
		}

		/// <summary>
		/// Lazily creates the compiler, loads its variable-watcher options and translates it.
		/// EdgeBarDispose saves those options back before disposing it.
		/// </summary>
		private ExpressCompiler GetCompilerService()
		{
			if (_compiler != null)
				return _compiler;

			_compiler = new ExpressCompiler(this);
			_compiler.SetVarWatcherOptions(this);
			_compiler.Translate();

			return _compiler;
		}

		#endregion

		#region public methods

		public void OnBeforeDocumentSaveEvent(SolidEdgeDocument doc)
		{
			try
			{
				if (LockEvents)
					return;

				if (AddInActive && (object)doc == (object)_asmDoc)
				{
					try
					{
						if (_Pages != null)
							_Pages.BeforeSave();
					}
					catch { }

					// A non-empty model is written together with a custom property holding the
					// add-in version. An empty model removes both, unless the stored rules could not
					// be read, so that a document with nothing to configure carries no marker.
					if (!Data.IsEmpty())
					{
						SaveDataModelToStorage();
						GardeFen.DesignConfigAddin.SolidEdgeUtil.SetCustomProperty(doc, Const.Prop_SEDC, GetSEDCVersion().ToString());
					}
					else if (!_dataLoadFailed)
					{
						DeleteDataModelInStorage();
						GardeFen.DesignConfigAddin.SolidEdgeUtil.DelCustomProperty(doc, Const.Prop_SEDC);
					}
				}
			}
			catch (Exception exc)
			{
				if (_pageIsSelected)
				{
					UIUtil.ShowExceptionDialog(Window, exc);
				}
			}
		}

		#endregion

		#region Private Methods

		/// <summary>
		/// Shows the description of the page being entered in the Solid Edge status bar.
		/// </summary>
		private void Pages_EnterPage(object sender, WizardManagerEventArgs<MyEdgeBarControl> e)
		{
			if (SEApp != null)
				SEApp.StatusBar = e.TargetPageDescription;
		}

		/// <summary>
		/// Disable the tabs if no license
		/// </summary>
		private void EnableDisableAddin(bool enabled, string EdgeBarDisableStatus)
		{
			// When enabled it loads and upgrades the stored model and opens the start page; when
			// disabled it deactivates the model, clears the first page and shows the reason there
			// and in the status bar. Both paths end by refreshing the toolbar through UpdateTabUI.
			try
			{
				if (IsEdgeBarPageUnloading)
					return;

				AddInActive = enabled;

				// UPDATE THE UI
				this.SuspendLayout();

				if (enabled)
				{
					LoadDataModelFromStorage(false);
					if (IsEdgeBarPageUnloading)
						return;

					Data.Activated = true;

					// assign ids for legacy data if missing
					Data.AssignMissingIDS();
					bool bModelUpdated;
					string WarningMessage;
					bModelUpdated = this.UpdateDataModel(out WarningMessage);
					// The player page opens directly only if the model can start with the player
					// and the upgrade succeeded, and either the setting asks for it or the
					// assembly is read-only.
					if ((Settings.StartWithPlayer || GardeFen.DesignConfigAddin.SolidEdgeUtil.IsReadOnly(AsmDoc)) && Data.CanStartWithPlayer() && bModelUpdated)
					{
						_Pages.SwitchToPage("PAGE_PLAYER");
					}
					else
					{
						// Page indexes here start at 1 with the assembly page, so Current above 1
						// means a later page was open and the first page has to reload its
						// content.
						bool gotoassemblyPage = (_Pages.Current > 1);
						_Pages.SwitchToPage(1);

						if (gotoassemblyPage)
						{
							_Pages.GetPage(1).OnReloadPage();
						}
					}

					// Any upgrade warning appears in the status bar after a 5-second delay, so it
					// is not overwritten by the page status text.
					if (!string.IsNullOrEmpty(WarningMessage))
						SetSolidEdgeStatusBarMessage(WarningMessage, 5);
				}
				else
				{
					Data.Activated = false;
					_Pages.SwitchToPage(1);
					_Pages.GetPage(1).OnClearPage();

					SEApp.StatusBar = EdgeBarDisableStatus;

					var ucp = (GardeFen.DesignConfigAddin.WizardPages.ucPageAssembly)(object)_Pages.GetPage(1);
					ucp.SetUIErrorMsg(EdgeBarDisableStatus);
				}

				UpdateTabUI();
			}
            catch (Exception exc)
            {
                UIUtil.ShowExceptionDialog(Window, exc);
			}
			finally
			{
				this.ResumeLayout();
			}
		}

		/// <summary>
		/// Marshals onto the UI thread. Passing "RESTART_PAGE" also makes the player page reload
		/// after the switch.
		/// </summary>
		public void SwitchToPlayerPage(string options)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				_Pages.SwitchToPage("PAGE_PLAYER", options);
				var ucp = (GardeFen.DesignConfigAddin.WizardPages.ucPagePlayer)(object)_Pages.GetPage("PAGE_PLAYER");
				if (options == "RESTART_PAGE")
					ucp.OnReloadPage();
				UpdateTabUI();
			});
		}

		public void SwitchToModelsPage(string options)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				if (_Pages == null)
					return;
				_Pages.SwitchToPage("PAGE_MODELS", options);
				UpdateTabUI();
			});
		}

		/// <summary>
		/// Forwards a named event to the models page on the UI thread; nothing happens before the
		/// pages exist.
		/// </summary>
		public void SignalToModelsPage(string eventName, string eventArg)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				if (_Pages == null)
					return;
				var ucp = (GardeFen.DesignConfigAddin.WizardPages.ucPageModels)(object)_Pages.GetPage("PAGE_MODELS");
				ucp.OnNotifyPage(eventName, eventArg);
			});
		}

		public void SignalToRulesPage(string eventName, string eventArg)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				if (_Pages == null)
					return;
				var ucp = (GardeFen.DesignConfigAddin.WizardPages.ucPageRules)(object)_Pages.GetPage("PAGE_RULES");
				ucp.OnNotifyPage(eventName, eventArg);
			});
		}

		/// <summary>
		/// Errors are logged and rethrown, so OnBeforeDocumentSaveEvent's handler decides whether
		/// to show them.
		/// </summary>
		public void SaveDataModelToStorage()
		{
			try
			{
				StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, _data);
			}
			catch (Exception exc)
			{
				SystemUtil.Debug("SaveDataModelToStorage", exc);
				throw;
			}
		}

		/// <summary>
		/// Set when reading stored rules throws. While set, saving an empty model does not delete
		/// the stored rules, which keeps rules that could not be read.
		/// </summary>
		private bool _dataLoadFailed;

		public void LoadDataModelFromStorage(bool createIfMissing)
		{
			try
			{
				DataModel model = StorageManager<DataModel>.GetDataModelFromStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, createIfMissing);
				_dataLoadFailed = false;
				// A null result keeps the current _data, for example the empty model from
				// InitEnvironment, instead of clearing it.
				if (model != null)
					_data = model;

				if (_data != null && _data.DraftModels == null)
					_data.DraftModels = new List<ModelInfo>();
			}
			catch (Exception exc)
			{
				// Load errors are swallowed after logging; callers only see the effect through
				// _dataLoadFailed.
				SystemUtil.Debug("LoadDataModelFromStorage", exc);
				_dataLoadFailed = true;
			}
		}

		/// <summary>
		/// Writes null under the same storage name, which is how stored rules are removed; failures
		/// are only logged.
		/// </summary>
		public void DeleteDataModelInStorage()
		{
			try
			{
				StorageManager<DataModel>.SetDataModelToStorage("DesignConfig", (SolidEdgeDocument)_asmDoc, null);
			}
			catch (Exception exc)
			{
				SystemUtil.Debug("DeleteDataModelInStorage", exc);
			}
		}
		#endregion

		#region Highlight Management

		/// <summary>
		/// Read once from Solid Edge's selected-color parameter and cached for the control's
		/// lifetime, so a later change of that color is not picked up.
		/// </summary>
		private int HighlightColor
		{
			get
			{
				if (!_highlightColor.HasValue)
				{
					object c = null;
					_seApp.GetGlobalParameter(global::SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalColorSelected, ref c);
					_highlightColor = (int)c;
				}
				return _highlightColor.Value;
			}
		}

		/// <summary>
		/// Copies the items of the highlight set into a new list; the set is indexed from 1 to
		/// Count. With no set or an empty set the backup is an empty list.
		/// </summary>
		private void BackupHighLight()
		{
			try
			{
				_highlightSetBackup = new List<object>();

				// save highlight state
				if (_hlSet != null && _hlSet.Count > 0)
				{
					for (int i = 1; i <= _hlSet.Count; i++)
					{
						_highlightSetBackup.Add(_hlSet.Item(i));
					}
				}
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void RestoreHighLight()
		{
			try
			{
				// Restoring needs both an existing highlight set and a non-empty backup; the items
				// are added back without clearing between them.
				if (_hlSet != null && _highlightSetBackup != null && _highlightSetBackup.Count() > 0)
				{
					// restore highlight state
					ClearHighlight();
					foreach (object obj in _highlightSetBackup)
					{
						Highlight(obj, false);
					}
				}
			}
			catch (Exception)
			{
			}
		}

		public void Highlight(object obj)
		{
			Highlight(obj, true);
		}

		/// <summary>
		/// The central highlight routine. ModelInfo and OccurrenceInfo are turned into their key
		/// strings and passed to Highlight(string, false), which resolves the COM object and comes
		/// back here. Variables are skipped, and a whole assembly document highlights all of its
		/// top-level occurrences.
		/// </summary>
		public void Highlight(object obj, bool clearPreviousSelections)
		{
			if (clearPreviousSelections)
			{
				ClearHighlight();
			}

			if (obj == null)
				return;

			if (obj is SolidEdge.Framework.Interop.variable)
				return;

			// lazy creation
			if (_hlSet == null)
			{
				// The highlight set is created on first use and kept until RemoveHighlight deletes
				// it.
				_hlSet = _asmDoc.HighlightSets.Add();
			}

			if (obj is ModelInfo modelInfo)
			{
				Highlight(modelInfo.Refkey, false);
			}
			else if (obj is OccurrenceInfo occInfo)
			{
				Highlight(occInfo.ModelKey, false);
			}
			else
			{
				if (obj is SolidEdge.Assembly.Interop.AssemblyDocument asm)
				{
					// The set is cleared again so that the assembly's occurrences replace whatever
					// was highlighted before.
					ClearHighlight();
					foreach (SolidEdge.Assembly.Interop.Occurrence occ in asm.Occurrences)
					{
						_hlSet.AddItem(occ);
					}
				}
				else if (obj is SolidEdge.Assembly.Interop.SubOccurrence subocc)
				{
					// A sub-occurrence is highlighted through its Reference object.
					_hlSet.AddItem(subocc.Reference);
				}
				else
				{
					try
					{
						_hlSet.AddItem(obj);
					}
					catch (Exception exc)
					{
						SystemUtil.Debug("Highlight/AddItem", exc);
					}
				}

				// Color and Draw run after every direct add, so each call repaints the whole set.
				_hlSet.Color = HighlightColor;
				_hlSet.Draw();
			}
		}

		public void Highlight(ModelInfo modelInfo)
		{
			Highlight(modelInfo, true);
		}

		/// <summary>
		/// Highlight the given subobject as part of an interpart relationship
		/// </summary>
		public void Highlight(ModelInfo modelInfo, object obj)
		{
			// A null sub-object clears the highlight. A dimension that belongs to an occurrence is
			// wrapped in an assembly reference to that occurrence before it is highlighted.
			if (obj == null)
			{
				ClearHighlight();
				return;
			}
			object ch = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(KeyContext, modelInfo.Refkey, modelInfo.Name);

			if (obj is SolidEdge.FrameworkSupport.Interop.Dimension && ch is SolidEdge.Assembly.Interop.Occurrence)
				obj = AsmDoc.CreateReference((SolidEdge.Assembly.Interop.Occurrence)ch, obj);

			Highlight(obj);
		}

		public void Highlight(ModelInfo modelInfo, bool clearPreviousSelections)
		{
			try
			{
				Highlight(modelInfo as object, clearPreviousSelections);
			}
			catch (Exception)
			{
			}
		}

		public void Highlight(string refKey)
		{
			try
			{
				Highlight(refKey, true);
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// The main-assembly key only clears the highlight, and the missing-file key does nothing.
		/// Any other key is resolved to an assembly, occurrence or sub-occurrence, and a key that
		/// cannot be resolved is ignored without an error.
		/// </summary>
		public void Highlight(string refKey, bool clearPreviousSelections)
		{
			if (clearPreviousSelections)
				ClearHighlight();

			if (string.IsNullOrEmpty(refKey))
				return;

			if (refKey == "$MAINASMKEY$")
			{
				ClearHighlight();
			}
			else if (refKey == "$MISSINGFILEKEY$")
				return;
			else
			{
				object obj = null;
				try
				{
					obj = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(KeyContext, refKey);
				}
				catch (Exception)
				{
				}
				if (obj == null)
					return;

				Highlight(obj, clearPreviousSelections);
			}
		}

		/// <summary>
		/// Empties the set and redraws it but keeps the set for reuse. RemoveHighlight also deletes
		/// and releases it.
		/// </summary>
		public void ClearHighlight()
		{
			try
			{
				if (_hlSet != null)
				{
					_hlSet.RemoveAll();
					_hlSet.Draw();
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Errors from RemoveAll, Draw or Delete reach the caller, but the finally block still
		/// releases the COM object and clears the field.
		/// </summary>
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
				if (_hlSet != null)
				{
					Marshal.ReleaseComObject(_hlSet);
					_hlSet = null;
				}
			}
		}

		#endregion

		#region Select Set Management

		/// <summary>
		/// Resolves the key to an object and passes it to AddToSelectSet(object). An empty key, or
		/// one that cannot be resolved, leaves the select set alone.
		/// </summary>
		public void AddToSelectSet(string refKey, bool clearPreviousSelections)
		{
			try
			{
				if (clearPreviousSelections)
					ClearSelectSet();

				if (string.IsNullOrWhiteSpace(refKey))
					return;

				object obj = SolidEdgeUtil.GetObjectFromBase64Key(KeyContext, refKey, "");
				if (obj != null)
					AddToSelectSet(obj, clearPreviousSelections);
			}
			catch (Exception)
			{
			}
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
			catch (Exception)
			{
			}
		}

		public void AddToSelectSet(object obj, bool clearPreviousSelections)
		{
			try
			{
				if (clearPreviousSelections)
					ClearSelectSet();

				if (obj == null)
					return;

				// Selecting the main assembly document means an empty selection, so the active
				// select set is cleared instead of added to.
				if (obj.Equals(_asmDoc))
					SEApp.ActiveSelectSet.RemoveAll();
				else SolidEdgeUtil.AddSelectSet(KeyContext, obj, true);

				SEApp.ActiveSelectSet.RefreshDisplay();
			}
			catch (Exception)
			{
			}
		}

		public void ClearSelectSet()
		{
			try
			{
				// clear selection set
				SEApp.ActiveSelectSet.RemoveAll();
				SEApp.ActiveSelectSet.RefreshDisplay();
			}
			catch (Exception)
			{
			}
		}

		#endregion

		#region Cursor Management

		/// <summary>
		/// When called off the UI thread, the call posts itself back with BeginInvoke and returns
		/// before the cursor changes. CursorCross and CursorNormal work the same way.
		/// </summary>
		public void CursorWait()
		{
			if (this.InvokeRequired)
			{
				BeginInvoke((MethodInvoker)CursorWait);
			}
			else
				Cursor = Cursors.WaitCursor;
		}

		public void CursorCross()
		{
			if (this.InvokeRequired)
			{
				BeginInvoke((MethodInvoker)CursorCross);
			}
			else
				Cursor = Cursors.Cross;
		}

		public void CursorNormal()
		{
			if (this.InvokeRequired)
			{
				BeginInvoke((MethodInvoker)CursorNormal);
			}
			else Cursor = Cursors.Default;
		}
		#endregion

		#region License Management

		/// <summary>
		/// Activates the saved license, falling back automatically if it is not available, then
		/// runs two extra checks that can set the license back to unlicensed. Each failure fills
		/// _license_error, which _PageSelected shows when the add-in is disabled.
		/// </summary>
		private void InitializeLicense()
		{
			RegistryKey registryKey = null;
			try
			{
				int codelicmgr = 0;
				AddinLicense = AILicenseManager.SetActiveLicenseAutoFallback(Settings.ActiveLicense, out codelicmgr);
				if (AddinLicense == AILicenseManager.ELicenseType.unlicensed)
				{
					_license_error = string.Format(CommonStrings.License_Unavailable, "Design Configurator");
					SystemUtil.Debug("Unlicensed! (Code=" + codelicmgr.ToString() + ")");
					return;
				}

				// check for tampering on system date
				registryKey = Registry.CurrentUser.OpenSubKey("SOFTWARE\\GardeFen\\Products\\DesignConfig", false);
				// A missing key or value, or a date that does not match the exact "yyyy-MM-dd
				// HH:mm:ss" pattern, skips this check.
				if (registryKey != null)
				{
					string installDate = (string)registryKey.GetValue("InstallDate", null);
					if (installDate != null)
					{
						DateTime installed;
						if (DateTime.TryParseExact(installDate, "yyyy-MM-dd HH:mm:ss", CultureInfo.InvariantCulture, DateTimeStyles.None, out installed))
						{
							// An install date later than the current local time removes the
							// license.
							if (installed > DateTime.Now)
							{
								_license_error = string.Format("{0} license expired due to system date tampering.", "Design Configurator");
								AddinLicense = AILicenseManager.ELicenseType.unlicensed;
								return;
							}
						}
					}
				}

				// check supported Solid Edge versions
				string supportedVersions = "2024,2025+";
				// The version check is skipped when the environment license override returns 1 or
				// more.
				if (AddinLicense != AILicenseManager.ELicenseType.unlicensed && (int)AILicenseManager.GetEnvLicenseOverride() < 1)
				{
					string[] versions = supportedVersions.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries);
					int seVersion = GardeFen.DesignConfigAddin.SolidEdgeUtil.SEYearVersion(_seApp);
					bool unsupported = true;
					foreach (string version in versions)
					{
						// An entry ending in "+" accepts its year and every later one; any other
						// entry must match exactly. For example, with "2024,2025+" a Solid Edge
						// year of 2026 passes through "2025+", 2024 passes through the exact
						// match, and 2023 fails both.
						if (version.EndsWith("+"))
						{
							if (int.Parse(version.TrimEnd("+".ToCharArray())) <= seVersion)
							{
								unsupported = false;
								break;
							}
						}
						else if (int.Parse(version) == seVersion)
						{
							unsupported = false;
							break;
						}
					}

					if (unsupported)
					{
						_license_error = string.Format(CommonStrings.License_Mismatch, "Design Configurator", supportedVersions);
						AddinLicense = AILicenseManager.ELicenseType.unlicensed;
					}
				}
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
			finally
			{
				// The registry key is closed on every path, including the early returns above.
				if (registryKey != null)
					registryKey.Close();
			}
		}

		/// <summary>
		/// Moves from standard or advanced back to basic, does nothing if already basic or
		/// unlicensed, then stores the choice and runs the license checks again.
		/// Settings.ActiveLicense is set before the activation attempt.
		/// </summary>
		private void ReleaseLicense()
		{
			try
			{
				if (AddinLicense == AILicenseManager.ELicenseType.unlicensed)
					return;

				if (AddinLicense == AILicenseManager.ELicenseType.basic)
					return;

				Settings.ActiveLicense = AILicenseManager.ELicenseType.basic;
				int lastError = 0;
				bool check = AILicenseManager.SetActiveLicense(AILicenseManager.ELicenseType.basic, out lastError);
				if (!check)
				{
					// A failed activation with error code 0 shows nothing and goes on to store and
					// re-check as though it had succeeded.
					if (lastError != 0)
					{
						UIUtil.ShowLicenseError(Window, lastError);
						return;
					}
				}
				Settings.WriteToRegistry();

				InitializeLicense();
				OnLicenseChange();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		/// <summary>
		/// Activates the requested license; if that fails, it reactivates the license that was
		/// current before. The registry is written only when the stored choice actually changes.
		/// </summary>
		private void SetLicense(AILicenseManager.ELicenseType lic)
		{
			try
			{
				if (AddinLicense == lic)
					return;

				int lastError = 0;
				bool check = AILicenseManager.SetActiveLicense(lic, out lastError);
				if (!check)
				{
					if (lastError != 0)
						UIUtil.ShowLicenseError(Window, lastError);
					AILicenseManager.SetActiveLicense(AddinLicense, out lastError);
					return;
				}

				if (Settings.ActiveLicense != lic)
				{
					Settings.ActiveLicense = lic;
					Settings.WriteToRegistry();
				}

				AddinLicense = lic;
				UpdateTabUI();
				OnLicenseChange();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private bool IsBasicLicenseTokenAvailable()
		{
			return AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.basic);
		}

		/// <summary>
		/// Builds the license menu each time it opens. Each tier is enabled only when its token is
		/// available, advanced is hidden when unavailable, and the current tier is checked. Release
		/// is enabled only for standard or advanced, and only when the basic token is available.
		/// </summary>
		private void TsbSettings_DropDownOpening(object sender, EventArgs e)
		{
			tsiReleaseLicense.Enabled = false;
			tsiLicenseBasic.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.basic);
			tsiLicenseStandard.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.standard);
			tsiLicenseAdvanced.Enabled = AILicenseManager.IsLicenseTokenAvailable(AILicenseManager.ELicenseType.advanced);

			tsiLicenseAdvanced.Visible = tsiLicenseAdvanced.Enabled;

			tsiLicenseBasic.Checked = false;
			tsiLicenseStandard.Checked = false;
			tsiLicenseAdvanced.Checked = false;
			switch (AddinLicense)
			{
				case AILicenseManager.ELicenseType.basic:
					tsiLicenseBasic.Checked = true;
					tsiReleaseLicense.Enabled = false;
					break;
				case AILicenseManager.ELicenseType.standard:
					tsiLicenseStandard.Checked = true;
					tsiReleaseLicense.Enabled = tsiLicenseBasic.Enabled;
					break;
				case AILicenseManager.ELicenseType.advanced:
					tsiLicenseAdvanced.Checked = true;
					tsiReleaseLicense.Enabled = tsiLicenseBasic.Enabled;
					break;
			}
		}

		private void TsiReleaseLicense_Click(object sender, EventArgs e)
		{
			ReleaseLicense();
		}

		private void TsiLicenseBasic_Click(object sender, EventArgs e)
		{
			SetLicense(AILicenseManager.ELicenseType.basic);
		}

		private void TsiLicenseStandard_Click(object sender, EventArgs e)
		{
			SetLicense(AILicenseManager.ELicenseType.standard);
		}

		private void TsiLicenseAdvanced_Click(object sender, EventArgs e)
		{
			SetLicense(AILicenseManager.ELicenseType.advanced);
		}

		#endregion

		#region Toolbar Management

		/// <summary>
		/// These move to the previous or next page without marshalling, so callers must already be
		/// on the UI thread.
		/// </summary>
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

		/// <summary>
		/// Marshals onto the UI thread, switches by page key and refreshes the toolbar.
		/// </summary>
		public void MoveToPage(string pageKey)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				_Pages.SwitchToPage(pageKey);
				UpdateTabUI();
			});
		}

		public void MoveToPage(string pageKey, string options)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				_Pages.SwitchToPage(pageKey, options);
				UpdateTabUI();
			});
		}

		/// <summary>
		/// Brings the toolbar into line with the current page and the add-in state. _eventLocked
		/// stays true for the whole update, so the Checked changes made here do not re-enter
		/// ToolStripButtonStepN_CheckedChanged and switch pages again. Errors are swallowed.
		/// </summary>
		private void UpdateTabUI()
		{
			try
			{
				_eventLocked = true;
				if (IsEdgeBarPageUnloading)
					return;

				toolStrip1.SuspendLayout();
				
				toolStrip1.Enabled = AddInActive;

				if (!AddInActive)
					toolStripTextBoxSearch.Text = "";

				// Exactly one step button is checked: the one whose Tag equals the current page
				// tag. When the add-in is inactive none is.
				tsbStep1.Checked = (AddInActive && (string)tsbStep1.Tag == _Pages.CurrentTag);
				tsbStep2.Checked = (AddInActive && (string)tsbStep2.Tag == _Pages.CurrentTag);
				tsbStep3.Checked = (AddInActive && (string)tsbStep3.Tag == _Pages.CurrentTag);
				tsbStep4.Checked = (AddInActive && (string)tsbStep4.Tag == _Pages.CurrentTag);
				tsbStep5.Checked = (AddInActive && (string)tsbStep5.Tag == _Pages.CurrentTag);

				_Pages.EnableAll(AddInActive);

				UpdateStepsEnabled();

				// The search box is enabled only when the add-in is active and the current page
				// supports search; its color shows that state.
				bool SearchEnabled = AddInActive && _Pages.PageCanSearch(_Pages.Current);

				toolStripTextBoxSearch.Enabled = SearchEnabled;
				toolStripTextBoxSearch.BackColor = SearchEnabled ? Color.LightYellow : SystemColors.Control;

				// Items are walked in toolbar order. For example, with PAGE_RULES current, the
				// buttons for PAGE_ASM and PAGE_INPUTS get "-DONE" icons, PAGE_RULES gets
				// "-CURRENT", and later buttons get "-INACTIVE". Tagged labels before the current
				// button get "Blu" and labels after it get "Gray".
				bool tabsCompleted = false;
				foreach (ToolStripItem item in toolStrip1.Items)
				{
					if (item.Tag != null)
					{
						string tabTag = (string)item.Tag;
						string tabImageName = GetBaseImageNameForStep(tabTag);

						string imageKey = null;

						if (item is ToolStripButton)
						{
							if (tabTag == _Pages.CurrentTag)
							{
								tabsCompleted = true;
								imageKey = tabImageName + "-CURRENT";
							}
							else
							{
								if (!tabsCompleted)
									imageKey = tabImageName + "-DONE";
								else imageKey = tabImageName + "-INACTIVE";
							}
						}
						else if (item is ToolStripLabel)
						{
							imageKey = tabImageName + (tabsCompleted ? "Gray" : "Blu");
						}

						if (imageKey != null)
							item.Image = imageListSteps.Images[imageKey];
					}
				}

				UpdateSubConfig();
			}
			catch
			{
			}
			finally
			{
				_eventLocked = false;
				toolStrip1.ResumeLayout();
			}
		}

		/// <summary>
		/// Step 4 needs at least one model and step 5 needs at least one input, on top of an active
		/// add-in. LockToolbar can override both.
		/// </summary>
		public void UpdateStepsEnabled()
		{
			try
			{
				bool hasModels = AddInActive && Data != null && Data.Models.Count > 0;
				tsbStep4.Enabled = hasModels;

				bool hasInputs = AddInActive && Data != null && Data.Inputs.Count > 0;
				tsbStep5.Enabled = hasInputs;
			}
			catch (Exception)
			{
			}
		}

		public void UpdateSubConfig()
		{
			tsbSubConfig.Enabled = true;
		}

		/// <summary>
		/// Maps a page tag to the base name of its icon in imageListSteps; unknown or blank tags
		/// give null. UpdateTabUI then adds a state suffix such as "-CURRENT".
		/// </summary>
		private string GetBaseImageNameForStep(string page)
		{
			string imgname = null;

			if (string.IsNullOrWhiteSpace(page))
				return null;

			switch (page)
			{
				case "PAGE_ASM":
					imgname = "Step1Icon";
					break;
				case "PAGE_INPUTS":
					imgname = "Step2Icon";
					break;
				case "PAGE_RULES":
					imgname = "Step3Icon";
					break;
				case "PAGE_MODELS":
					imgname = "Step4Icon";
					break;
				case "PAGE_PLAYER":
					imgname = "Run";
					break;
				case "SPACER":
					imgname = "Spacer";
					break;
			}
			return imgname;
		}

		#endregion

		#region UI Helpers

		/// <summary>
		/// Sleeps 1 ms and then pumps the message queue on the UI thread.
		/// </summary>
		public void DoEvents()
		{
			SystemUtil.InvokeIfRequired(this, () => {
				System.Threading.Thread.Sleep(1);
				System.Windows.Forms.Application.DoEvents();
			});
		}

		/// <summary>
		/// Returns if current UI or EditControl is unloading. No callback should execute in this case
		/// </summary>
		public bool IsEdgeBarPageUnloading
		{
			get
			{
				if (EdgeBarPageUnloading)
					return true;

				// A disposing or disposed control also counts as unloading, which covers callbacks
				// posted by timers after teardown.
				if (this.Disposing || this.IsDisposed)
					return true;

				return false;
			}
		}

		/// <summary>
		/// Enter or F3 passes the box text to the current page's search-next, then gives focus back
		/// to the box for the next search.
		/// </summary>
		private void ToolStripTextBoxSearch_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.Enter || e.KeyCode == Keys.F3)
			{
				if (_Pages.CurrentPage != null)
				{
					_Pages.CurrentPage.OnSearchNext(toolStripTextBoxSearch.Text);
					toolStripTextBoxSearch.Focus();
				}
			}
		}

		/// <summary>
		/// While the toolbar is locked, steps 1 to 3 and Settings are disabled, step 4 stays
		/// enabled only if debugVisible is true, and step 5 is always enabled. Unlocking enables
		/// all of them. Nothing happens before the pages exist.
		/// </summary>
		public void LockToolbar(bool value, bool debugVisible)
		{
			if (_Pages == null)
				return;

			SystemUtil.InvokeIfRequired(this, () => {
				this.tsbStep1.Enabled = !value;
				this.tsbStep2.Enabled = !value;
				this.tsbStep3.Enabled = !value;
				this.tsbStep4.Enabled = !value | debugVisible;
				this.tsbStep5.Enabled = true;
				this.tsbSettings.Enabled = !value;
			});
		}
		#endregion

		#region Toolbar Event Handlers

		/// <summary>
		/// The button's Tag is used as the page key. UpdateTabUI then unchecks the other buttons
		/// under _eventLocked, so those changes do not switch pages again.
		/// </summary>
		private void ToolStripButtonStepN_CheckedChanged(object sender, EventArgs e)
		{
			try
			{
				if (_eventLocked)
					return;

				ToolStripButton tsb = ((ToolStripButton)sender);
				string tag = (string)tsb.Tag;
				_Pages.SwitchToPage(tag);
				UpdateTabUI();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void TsiHelp_Click(object sender, EventArgs e)
		{
			try
			{
				DoHelp();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void AboutToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				DoAbout();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void SettingsToolStripMenuItem_Click(object sender, EventArgs e)
		{
			try
			{
				DoSettings();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void TsbSettings_ButtonClick(object sender, EventArgs e)
		{
			try
			{
				DoSettings();
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}
		#endregion

		#region ContextMenu

		/// <summary>
		/// The executing assembly's version; OnBeforeDocumentSaveEvent writes it into the
		/// document's custom property.
		/// </summary>
		public Version GetSEDCVersion()
		{
			Assembly asm = Assembly.GetExecutingAssembly();
			return asm.GetName().Version;
		}

		/// <summary>
		/// Builds the About text from the assembly version, the file's last write date, the current
		/// license, the DPI in language-debug mode, and any licensing error, then shows it in a
		/// message box.
		/// </summary>
		public void DoAbout()
		{
			Assembly asm = Assembly.GetExecutingAssembly();
			FileInfo info = new FileInfo(asm.Location);
			DateTime lastupd = info.LastWriteTime;
			Version ver = asm.GetName().Version;
			string p = ver.ToString();

			// A minor revision of 100 or more is labelled alpha and 50 to 99 is labelled beta;
			// alpha is tested first. For example, 120 gives " *alpha preview*" and 60 gives "
			// *beta*".
			bool isbeta = ver.MinorRevision>=50;
			bool isalpha = ver.MinorRevision >= 100;

			p = "2410 (" + p + ")";

			if (isalpha)
			{
				p += " *alpha preview*";
			} else if (isbeta)
			{
				p += " *beta*";
			}
			var sb = new StringBuilder();
			// Takes the last entry of the supported-versions list and drops its "+", so "2025+"
			// appears as 2025.
			sb.AppendLine("Solid Edge Design Configurator " + "2024,2025+".Split(',').LastOrDefault().Replace("+", ""));
			sb.AppendLine();
			sb.AppendLine(LanguageManager.LNG("myEdgeBarControl_prodVer", "Version") + " " + p);
			sb.AppendLine(LanguageManager.LNG("myEdgeBarControl_lic", "Current license") + ": " + GardeFen.Managers.LanguageManager.TranslateEnum(AddinLicense));
			sb.AppendLine(LanguageManager.LNG("myEdgeBarControl_lastUpd", "Last updated on") + ": " + lastupd.ToShortDateString());
			if (LanguageManager.LanguageDebugMode())
			{
				float dpi = GraphicUtil.GetDPI(this);
				sb.AppendLine(LanguageManager.LNG("myEdgeBarControl_screenDpi", "Current screen DPI") + ": " + dpi.ToString());
			}

			// if license error, we show it here
			if (AILicenseManager.IsGardeFenLicensingInitialized)
			{
				string laststatus = AILicenseManager.LastGardeFenLicensingError();
				if (!string.IsNullOrEmpty(laststatus))
				{
					sb.AppendLine("GardeFen License: " + laststatus);
				}
			}
			
			MessageBox.Show(sb.ToString(), LanguageManager.LNG("myEdgeBarControl_about", "About"), MessageBoxButtons.OK, MessageBoxIcon.Information);
		}

		public void DoHelp()
		{
			HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "1");
		}

		/// <summary>
		/// After the dialog returns OK, language, preferences and license are applied again, and
		/// page-level license handling runs only if the license changed. Pages are translated again
		/// and the first page reloads.
		/// </summary>
		public void DoSettings()
		{
			AILicenseManager.ELicenseType previouslicense = AddinLicense;

			// The dialog starts from the license that is actually active, not from the one saved
			// earlier.
			_appSettings.ActiveLicense = AddinLicense;
			DialogResult dr = FormSettings.ShowSettings(Window, _appSettings);
			if (dr == DialogResult.OK)
			{
				InitializeLanguage();
				InitializePreferences();
				InitializeLicense();
				// If this changes Checked, CheckedChanged switches to the page named by step 1's
				// Tag.
				tsbStep1.Checked = true;

				// refresh capabilities....
				if (previouslicense != AddinLicense)
					OnLicenseChange();

				if (_Pages != null)
				{
					_Pages.TranslatePages();
					_Pages.GetPage(1)?.OnReloadPage();
				}

				// restore status bar
				SEApp.StatusBar = "";
			}
		}

		/// <summary>
		/// Shows the wait cursor while the compiler edits the expression and restores it in
		/// finally. Returns false after showing an exception.
		/// </summary>
		public bool EditExpression(Control ctl, ModelInfo mdl, string meType, string meDesc)
		{
			try
			{
				CursorWait();
				return Compiler.CompileAndEditExpression(ctl, mdl, meType, meDesc);
			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
			finally
			{
				CursorNormal();
			}
			return false;
		}

		#endregion

		#region File Helpers

		public string ResolveFile(string file)
		{
			return ResolveFile(file, "");
		}

		/// <summary>
		/// Turns a resolvable file path into a shorter form relative to the assembly folder: just
		/// the file name when it is in the same folder, otherwise a relative folder plus the file
		/// name. The input comes back unchanged when it cannot be resolved or no relative path is
		/// found.
		/// </summary>
		public string ShortizeFile(string file)
		{
			string newfile = ResolveFile(file);
			if (string.IsNullOrEmpty(newfile))
				return file;

			if (string.IsNullOrEmpty(AsmPath))
				return file;

			if (PathUtil.IsSameFileFolder(file, AsmPath))
				return Path.GetFileName(newfile);

			string asmPath = PathUtil.GetRelativePath(AsmPath, Path.GetDirectoryName(newfile));
			if (string.IsNullOrEmpty(asmPath))
				return file;

			return Path.Combine(asmPath, Path.GetFileName(newfile));
		}

		/// <summary>
		/// Resolution order: a resource moniker is extracted from the model to a temporary file, an
		/// existing path is returned as-is, and otherwise PathUtil.FileResolve searches from the
		/// assembly folder and docpath. Null means nothing was found.
		/// </summary>
		public string ResolveFile(string file, string docpath)
		{
			string newfile = null;

			if (Data.IsResourceFileMoniker(file))
			{
				FileResourceItem fr = Data.FindResourceFile(file);
				if (fr == null)
					return null;
				else return fr.SaveAsTempFile(false, false);
			}
			else if (File.Exists(file))
				return file;
			else if (PathUtil.FileResolve(AsmPath, docpath, file, out newfile))
			{
				return newfile;
			}
			else
				return null;
		}
		#endregion

		#region datamodel

		/// <summary>
		/// Stores the result and the page it came from, then opens the player page with the option
		/// to show the compiler report.
		/// </summary>
		public void EmitCheckerErrors(CompilerResult cr, string FromPage)
		{
			LastCompilerResult = cr;
			LastOffendingPage = FromPage;

			// no compile errors, just show checker & compiler report
			_Pages.SwitchToPage("PAGE_PLAYER", "SHOW_COMPILER_RESULT");
		}

		public void ResetCheckerErrors()
		{
			LastCompilerResult = null;
			LastOffendingPage = "";
		}

		/// <summary>
		/// Adapt from previous beta releases format to this new one.
		/// </summary>
		/// <param name="WarningMessage">Additional message to user</param>
		/// <returns>If a model cannot be upgraded, the whole update process fails</returns>
		public bool UpdateDataModel(out string WarningMessage)
		{
			WarningMessage = string.Empty;

			// On success the warning stays empty, unless mode action definitions were upgraded. In
			// that case the document is marked dirty so the upgraded model is written on the next
			// save.
			bool ok = ModelInfoUtil.UpdateDataModelInfo(this, Data, out var SmallWarningMessage, out var UpdatedModeActionDefinitions);
			if (!ok)
			{
				WarningMessage = SmallWarningMessage;
			}
			else if (UpdatedModeActionDefinitions)
			{
				WarningMessage = "One or more mode action definitions has been upgraded from a previous version.";
				MarkDocumentAsDirty();
			}

			return ok;
		}

		#endregion

		#region standard edgebar keyboard management

		/// <summary>
		/// F2 opens the settings drop-down and focuses the search box inside it, but only on pages
		/// that support search.
		/// </summary>
		private void MyEdgeBarControl_KeyDown(object sender, KeyEventArgs e)
		{
			if (e.KeyCode == Keys.F2)
			{
				if (_Pages == null)
					return;

				if (_Pages.PageCanSearch(_Pages.Current))
				{
					tsbSettings.Select();
					tsbSettings.ShowDropDown();
					toolStripTextBoxSearch.Focus();
				}
			}
		}
		#endregion

		#region Event Handlers
		public void OnHelp()
		{
			try
			{
				if (_Pages != null && _Pages.CurrentPage != null)
				{
					_Pages.CurrentPage.OnHelp();
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Passes the license change to the current page only; errors are ignored.
		/// </summary>
		public void OnLicenseChange()
		{
			try
			{
				if (_Pages != null && _Pages.CurrentPage != null)
				{
					_Pages.CurrentPage.OnLicenseChange();
				}
			}
			catch (Exception)
			{
			}
		}

		/// <summary>
		/// Block thread and wait for background asynchronous processing on the web page processor to be complete
		/// Note : this is required to change editor content asynchronously, ie. on debugger startup
		/// </summary>
		public void WaitForWebPageIdle(int timeoutMS)
		{
			// Polls every 100 ms while pumping messages, and returns when rendering stops or the
			// timeout passes, with no sign of which one happened. For example, 1000 ms allows
			// about ten polls.
			var loaderTimeout = TimeSpan.FromMilliseconds(timeoutMS);
			var loaderTimer = Stopwatch.StartNew();
			while (IsWebPageRendering && loaderTimer.Elapsed < loaderTimeout)
			{
				Thread.Sleep(100); // sleep some clock cycles
				DoEvents();
			}
			return;
		}

		/// <summary>
		/// Show message on status bar after x seconds
		/// </summary>
		public void SetSolidEdgeStatusBarMessage(string message, int seconds)
		{
			// Runs on a thread-pool continuation after the delay. The text gets an "SEDC: "
			// prefix, and errors are ignored.
			Task.Delay(new TimeSpan(0, 0, seconds)).ContinueWith(o => {
				try
				{
					if (SEApp != null)
					{
						SEApp.StatusBar = "SEDC: " + message;
					}
				}
				catch { }
			});
		}

		/// <summary>
		/// Does nothing while the add-in is inactive or no assembly is loaded.
		/// </summary>
		public void MarkDocumentAsDirty()
		{
			if (AddInActive && _asmDoc != null)
			{
				if (_asmDoc.Dirty == false)
					_asmDoc.Dirty = true;
			}
		}

		#endregion

		#region highlight & cursor functions

		/// <summary>
		/// Does this component have design configurator rules attached?
		/// </summary>
		public bool IsComponentWithRules(object item, out string modelKey)
		{
			modelKey = string.Empty;
			// Walks up from the given item to a sub-assembly occurrence or an assembly document
			// and reports whether rules are stored for it. modelKey is filled only when a
			// sub-assembly occurrence matches.
			if (item == null)
				return false;
			else if (item is SelectSet)
			{
				var ss = (SelectSet)item;
				// Only a select set holding exactly one item is examined.
				if (ss.Count != 1)
					return false;

				var obj = ss.Item(1);
				return IsComponentWithRules(obj, out modelKey);
			}
			else if (item is SolidEdge.Framework.Interop.Reference)
			{
				// References, occurrence collections, sub-occurrence collections and
				// sub-occurrences are each reduced to their parent or occurrence and checked
				// again.
				var refo = (SolidEdge.Framework.Interop.Reference)item;
				return IsComponentWithRules(refo.ImmediateParent, out modelKey);
			}
			else if (item is SolidEdge.Assembly.Interop.Occurrences)
			{
				var occs = (SolidEdge.Assembly.Interop.Occurrences)item;
				return IsComponentWithRules(occs.Parent, out modelKey);
			}
			else if (item is SolidEdge.Assembly.Interop.SubOccurrences)
			{
				var socs = (SolidEdge.Assembly.Interop.SubOccurrences)item;
				return IsComponentWithRules(socs.Parent, out modelKey);
			}
			else if (item is SolidEdge.Assembly.Interop.SubOccurrence)
			{
				return IsComponentWithRules(((SolidEdge.Assembly.Interop.SubOccurrence)item).ThisAsOccurrence, out modelKey);
			}
			else if (item is SolidEdge.Assembly.Interop.Occurrence)
			{
				var occ = (SolidEdge.Assembly.Interop.Occurrence)item;
				if (occ.Parent == null)
					return false;

				// A part occurrence is checked through its parent, which ends at the owning
				// assembly document.
				if (!occ.Subassembly)
					return IsComponentWithRules(occ.Parent, out modelKey);
				else
				{
					if (IsFileWithRules(occ.OccurrenceFileName))
					{
						modelKey = SolidEdgeUtil.GetBase64RefKey(occ);
						return true;
					}
				}
			}
			else if (item is SolidEdgeDocument)
			{
				var doc = (SolidEdgeDocument)item;
				// Only assembly documents can carry rules. Storage is checked on the open document
				// first and on its file name if that throws.
				if (doc.Type != DocumentTypeConstants.igAssemblyDocument)
					return false;

				try
				{
					return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", doc);
				}
				catch
				{
				}
				return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", doc.FullName);
			}
			return false;
		}

		public bool IsFileWithRules(string file)
		{
			return StorageManager<DataModel>.HasDataModelFromStorage("DesignConfig", file);
		}

		/// <summary>
		/// Selects the occurrence for the key and starts the command from EditInPlaceCommandId on
		/// the UI thread. A key that cannot be resolved does nothing.
		/// </summary>
		public void EditAssemblyInPlace(string modelKey)
		{
			SystemUtil.InvokeIfRequired(this, () => {
				try
				{
					var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(KeyContext, modelKey);
					if (occ == null)
						return;

					AddToSelectSet((object)occ, true);
					SEApp.StartCommand((SolidEdgeCommandConstants)EditInPlaceCommandId);
				}
				catch (Exception exc)
				{
					UIUtil.ShowExceptionDialog(Window, exc);
				}
			});
		}
		#endregion

		#region Public Api : STEP 4


		/// <summary>
		/// Get DesignConfig data model as a JSON string
		/// </summary>
		public string GetDataModelAsJson()
		{
			if (Data == null)
				throw new ApplicationException("DesignConfig DataModel is not initialized");

			return Data.AsJson(false);
		}

		/// <summary>
		/// Get DesignConfig data Inputs as a JSON string
		/// </summary>
		public string GetDataInputsAsJson()
		{
			if (Data == null)
				throw new ApplicationException("DesignConfig DataModel is not initialized");

			return Data.AsJson(true);
		}

		/// <summary>
		/// Marshals onto the UI thread, reads the assembly BOM with the options parsed from tags,
		/// and returns indented JSON.
		/// </summary>
		public string GetBomAsJson(string Options)
		{
			if (InvokeRequired)
				return SystemUtil.InvokeIfRequired<string>(this, () => { return GetBomAsJson(Options); });

			List<string> PropertyNames = new List<string>();

			// "(ATTRIBS=" holds a comma-separated list of property names to include; empty entries
			// are dropped.
			string Values = GardeFen.DesignConfigAddin.TagsUtil.DecodeTagInString(Options, "(ATTRIBS=");
			if (!string.IsNullOrEmpty(Values))
			{
				PropertyNames.AddRange(Values.Split(",".ToCharArray(), StringSplitOptions.RemoveEmptyEntries));
			}

			bool flatbom = GardeFen.DesignConfigAddin.TagsUtil.IsTagInString(Options, "(FLATBOM)");
			bool atomicbom = GardeFen.DesignConfigAddin.TagsUtil.IsTagInString(Options, "(ATOMICBOM)");
			bool partlist = GardeFen.DesignConfigAddin.TagsUtil.IsTagInString(Options, "(PARTLIST)");

			var jsonSettings = new JsonSerializerSettings()
			{
				Formatting = Formatting.Indented
			};

			string pRet = "";
			BomOptions BomOptions = BomOptions.Default;
			{
				BomOptions.PropertyNames.AddRange(PropertyNames);
				// Later assignments win, so PARTLIST beats ATOMICBOM, which beats FLATBOM. For
				// example, "(FLATBOM)(PARTLIST)" gives PartList.
				if (flatbom)
					BomOptions.BomMode = E_BOM_Mode.BomList;
				if (atomicbom)
					BomOptions.BomMode = E_BOM_Mode.Atomic;
				if (partlist)
					BomOptions.BomMode = E_BOM_Mode.PartList;
			}
			GardeFen.Managers.BomManager mgr = new GardeFen.Managers.BomManager(BomOptions);
			var items = mgr.ReadBOM(AsmDoc);
			// In tree mode only the first item, the root, is serialized; its children travel
			// inside it. The other modes serialize the whole list.
			if (BomOptions.BomMode == E_BOM_Mode.BomTree)
			{
				BomItem root = items[0];
				pRet = JsonConvert.SerializeObject(root, jsonSettings);
				return pRet;
			}
			else
			{
				pRet = JsonConvert.SerializeObject(items, jsonSettings);
				return pRet;
			}
		}

		/// <summary>
		/// Generate a pack and go
		/// </summary>
		public bool PackAndGo(string Target, string Options)
		{
			// The caches are cleared so the name and folder come from the document as it is now.
			_AsmFile = string.Empty;		// force refresh ...
			_AsmPath = string.Empty;
			string asmFile = AsmFile;
			string asmPath = AsmPath;
			bool sameFolder = false;
			bool remove_rules = GardeFen.DesignConfigAddin.TagsUtil.IsTagInString(Options, "(REMOVERULES)");

			if (string.IsNullOrEmpty(Target))
			{
				throw new ArgumentNullException("Target");
			}

			// A target ending in ".asm" is a file name; a bare name is placed in the assembly
			// folder. Any other target is a folder, and the current assembly file name is kept.
			if (Target.EndsWith(".asm", StringComparison.CurrentCultureIgnoreCase))
			{
				sameFolder = true;

				if (string.IsNullOrEmpty(Path.GetDirectoryName(Target)))
				{
					Target = Path.Combine(asmPath, Target);
				}
			}

			string newPath = sameFolder ? Path.GetDirectoryName(Target) : Target;
			string newFile = sameFolder ? Path.GetFileName(Target) : asmFile;

			try
			{
				// LockEvents stays set during the save-as, so OnBeforeDocumentSaveEvent returns
				// early and does not write the model; it is reset in finally.
				LockEvents = true;
				GardeFen.DesignConfigAddin.SolidEdgeUtil.AssemblySaveAs(AsmDoc, newPath, newFile, remove_rules);
			}
			finally
			{
				LockEvents = false;
			}
			// The only return value is true; a failure shows up as an exception from the save-as.
			return true;
		}

		/// <summary>
		/// Get all defined input fields and their values
		/// </summary>
		public string[] GetInputFields(bool RequiredOnly)
		{
			if (Data == null)
				throw new ApplicationException("DesignConfig DataModel is not initialized");

			if (!Data.Activated)
				return new string[0];

			// Returns the names of inputs that are not suppressed. With RequiredOnly set, only
			// required inputs are included. An inactive model gives an empty array.
			return Data.Inputs
				.Where(inp => !inp.Suppressed && (RequiredOnly ? inp.Required : true))
				.Select(inp => inp.Name)
				.ToArray();
		}

		/// <summary>
		/// Check if the current assembly has DesignConfigurator data attached
		/// </summary>
		public bool HasDesignConfigData
		{
			get
			{
				if (Data == null)
					return false;
				else if (!Data.Activated)
					return false;
				else return !Data.IsEmpty();
			}
		}

		/// <summary>
		/// The context and runner set here are what RunnerContext, CurrentRunner and
		/// IsConfigRunning report.
		/// </summary>
		public void SetRunnerContext(ModelRunContext runCtx)
		{
			_runnerContext = runCtx;
		}

		public void SetCurrentRunner(ExpressRunner runner)
		{
			_currentRunner = runner;
		}
		#endregion

		/// <summary>
		/// If exactly one non-main sub-assembly is selected and it has the configurator property,
		/// in-place editing starts right away and no menu is built. Otherwise the menu is rebuilt
		/// from all sub-assemblies that have that property.
		/// </summary>
		private void tsbSubConfig_DropDownOpening(object sender, EventArgs e)
		{
			try
			{
				var current_sel = SolidEdgeUtil.GetSelectedModels(KeyContext);
				if (current_sel != null && current_sel.Count == 1)
				{
					var model = current_sel.First();
					if (model != null && model.ModelType == ModelInfo.EModelType.assembly && !model.IsMainAssembly)
					{
						var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(KeyContext, model.ModelKey);
						if (GardeFen.DesignConfigAddin.SolidEdgeUtil.HasCustomProperty(occ, Const.Prop_SEDC))
						{
							EditAssemblyInPlace(model.ModelKey);
							return;
						}
					}
				}

				var subs = GardeFen.DesignConfigAddin.SolidEdgeUtil.GetSubAssemblies(AsmDoc, Const.Prop_SEDC);
				// The items are rebuilt on each opening, so the list matches the current assembly.
				tsbSubConfig.DropDownItems.Clear();

				if (subs == null || subs.Count == 0)
					return;

				// Each item's Tag holds its OccurrenceInfo. Hovering an item highlights it,
				// clicking it starts in-place editing, and closing the menu clears the highlight.
				subs.ForEach(sm =>
				{
					var menuItem = new ToolStripMenuItem();
					menuItem.Text = sm.Name;
					menuItem.Size = new System.Drawing.Size(200, 22);
					menuItem.Tag = sm;
					menuItem.Click += TsiSubConfig_Click;
					menuItem.MouseHover += TsiSubConfig_MouseHover;
					menuItem.Image = ImageList.Images["ASM"];
					tsbSubConfig.DropDownItems.Add(menuItem);
				});

			}
			catch (Exception exc)
			{
				UIUtil.ShowExceptionDialog(Window, exc);
			}
		}

		private void TsiSubConfig_MouseHover(object sender, EventArgs e)
		{
			ToolStripDropDownItem tsb = (ToolStripDropDownItem)sender;
			if (tsb == null)
				return;

			// OccurrenceInfo goes to the object overload, which highlights it by its model key.
			var sme = (OccurrenceInfo)tsb.Tag;
			Highlight((object)sme);
		}

		private void TsiSubConfig_Click(object sender, EventArgs e)
		{
			ToolStripDropDownItem tsb = (ToolStripDropDownItem)sender;
			if (tsb == null)
				return;

			var sme = (OccurrenceInfo)tsb.Tag;
			EditAssemblyInPlace(sme.ModelKey);
		}

		private void tsbSubConfig_DropDownClosed(object sender, EventArgs e)
		{
			ClearHighlight();
		}

		/// <summary>
		/// Modifier keys choose the action: Ctrl+Alt+Shift with a debugger attached runs DoDebug,
		/// Shift saves rules to JSON, Ctrl loads them, and no modifier opens Pack and Go.
		/// </summary>
		private void tsbPackAndGo_Click(object sender, EventArgs e)
		{
			if (Debugger.IsAttached && WinUtility.IsCtrlAltShiftPressed())
			{
				DoDebug();
			}
			else if (WinUtility.IsShiftPressed())
				DoSaveRules();
			else if (WinUtility.IsCtrlPressed())
				DoLoadRules();
			else DoPackAndGo();
		}

		/// <summary>
		/// Asks for the target through the dialog. Selection-only mode hands over to Solid Edge's
		/// own Pack and Go; otherwise the assembly is saved under the chosen name, and success is
		/// judged by whether the target file exists afterwards.
		/// </summary>
		public void DoPackAndGo()
		{
			SystemUtil.InvokeIfRequired(this, () => {
				bool selectionOnly = false;
				_AsmFile = string.Empty;		// force refresh ...
				_AsmPath = string.Empty;
				string asmFile = AsmFile;
				string asmPath = AsmPath;
				bool hideDetails = false;
				DialogResult dr = FormPackAndGo.ShowPackAndGo(Window, ref selectionOnly, ref asmFile, ref asmPath, ref hideDetails);
				if (dr != DialogResult.OK)
					return;

				if (selectionOnly)
					SolidEdgeUtil.StartPackAndGo(SEApp);
				else
				{
					string targetPath = Path.Combine(asmPath, asmFile);
					// A target with the same full path as the open assembly is rejected before
					// saving.
					if (PathUtil.IsSameFileFullPath(AsmDoc.FullName, targetPath))
					{
						UIUtil.ShowInfoDialog(Window, LanguageManager.LNG("formPackAndGo_export_samefile", "Cannot Pack&Go on the same assembly filename."));
						return;
					}
					try
					{
						LockEvents = true;
						SolidEdgeUtil.AssemblySaveAs(AsmDoc, asmPath, asmFile, hideDetails);
						if (File.Exists(targetPath))
						{
							UIUtil.ShowInfoDialog(Window, LanguageManager.LNG("formPackAndGo_export_ok", "Assembly exported successfully."));
							UIUtil.OpenFolderSelectFiles(targetPath);
						}
						else
						{
							UIUtil.ShowWarningDialog(Window, LanguageManager.LNG("formPackAndGo_export_fail", "Assembly export to target folder failed!"));
						}
					}
					catch (Exception exc)
					{
						UIUtil.ShowExceptionDialog(Window, exc);
					}
					finally
					{
						LockEvents = false;
					}
				}
			});
		}

		/// <summary>
		/// Writes the whole model as JSON. An empty model returns before any dialog is shown, and
		/// the default file name is the assembly name with a .json extension.
		/// </summary>
		public void DoSaveRules()
		{
			if (Data.IsEmpty())
				return;

			SystemUtil.InvokeIfRequired(this, () => {

				saveFileDialog1.Title = LanguageManager.LNG("myEdgeBarControl_saverules", "Save internal SEDC rules to file");
				saveFileDialog1.OverwritePrompt = true;
				saveFileDialog1.Filter = "SEDC rules (*.json)|*.json";
				saveFileDialog1.DefaultExt = "json";
				saveFileDialog1.FileName = Path.ChangeExtension(AsmFile, ".json");
				DialogResult dr = saveFileDialog1.ShowDialog(Window);
				if (dr != DialogResult.OK)
					return;

				try
				{
					File.WriteAllText(saveFileDialog1.FileName, GetDataModelAsJson());
				}
				catch
				{
					UIUtil.ShowWarningDialog(Window, "Failed to save SEDC rules to json.");
				}
			});
		}

		/// <summary>
		/// Reads a JSON file as a DataModel and, if it parses to a non-null model, replaces _data.
		/// It then writes the model to document storage at once and returns to the first page,
		/// reloading it.
		/// </summary>
		public void DoLoadRules()
		{
			SystemUtil.InvokeIfRequired(this, () => {

				openFileDialog1.Title = LanguageManager.LNG("myEdgeBarControl_loadrules", "Load internal SEDC rules from file");
				openFileDialog1.Filter = "SEDC rules (*.json)|*.json";
				openFileDialog1.DefaultExt = "json";
				openFileDialog1.FileName = Path.ChangeExtension(AsmFile, ".json");
				DialogResult dr = openFileDialog1.ShowDialog(Window);
				if (dr != DialogResult.OK)
					return;

				string file = openFileDialog1.FileName;
				if (!File.Exists(openFileDialog1.FileName))
					return;
				try
				{
					string sdata = File.ReadAllText(file);
					var jsonSettings = new JsonSerializerSettings()
					{
						Formatting = Formatting.Indented
					};

					// A parse error ends in the warning below. A null result leaves the current
					// model and storage as they were.
					DataModel dm = JsonConvert.DeserializeObject(sdata, typeof(DataModel), jsonSettings) as DataModel;
					if (dm != null)
					{
						_data = dm;
						SaveDataModelToStorage();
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
	}
}
