/*
 * Shows a configuration's input form in an embedded WebView2 browser, keeps its computed fields up
 * to date while the user edits, and starts the configuration run when the form is submitted.
 * OnInit must run first: it sets Main, creates the browser proxy and resolves the template and
 * target folders. After that, OnEnterPage and OnReloadPage call InitializeWebPage, which copies
 * the player files, navigates to player.htm and builds the form state on a background task. Change
 * events recompute values, visibility and validation. Submit caches the committed values in
 * Main.Compiler.LastCommittedValues and starts an ExpressRunner; the next render restores that
 * cache, and profile files can save or replace it. Button events either switch to another wizard
 * page or start a mouse picker, which writes measured values or model names back into a field
 * through SetFieldValue.
 */
using C1.Win.C1FlexGrid;
using C1.Win.C1FlexGrid.Util;
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using Newtonsoft.Json.Linq;
using OpenMcdf;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Folders;
using GardeFen.DesignConfigAddin.Managers;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.DesignConfigAddin.Properties;
using GardeFen.DesignConfigAddin.SolidEdgeCommand;
using GardeFen.DesignConfigAddin.Utilities;
using GardeFen.DesignConfigAddin.Web;
using GardeFen.DesignConfigApi;
using GardeFen.DesignConfigControls.WpfControls;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;
using SolidEdgePicker;
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Runtime.CompilerServices;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using static GardeFen.DesignConfigAddin.Models.MyConstant;
using static GardeFen.DesignConfigAddin.Web.PlayerStrings;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    public partial class ucPagePlayer : UserControl
    {
        /// <summary>
        /// The English defaults are set before InitializeComponent. Translate later passes each one
        /// to LanguageManager.LNG as the fallback, so a missing translation key keeps this text.
        /// </summary>
        public ucPagePlayer()
        {
            _browser = null;
            _runner = null;

            //  default lables
            lng_pageDesc = "Execute the configuration process after gathering data on the custom user interface.";
            lng_config_rule_errors = "Configuration rule errors:";
            lng_config_compiler_error = "Configuration compiler error:";
            lng_config_val_error = "Configuration values error:";
            lng_cant_write_css = "Cannot overwrite custom css file:{0}";
            lng_cant_write_img = "Cannot overwrite custom image file:{0}";
            lng_header_player = "Execute configuration process";
            lng_header_report = "Configuration rules report";

            // These two texts are passed to SetupHtmlForm whenever the form is rendered, so they
            // label the start button and its tooltip inside the web page rather than a WinForms
            // control.
            lng_web_btn_config = "Start Configuration";
            lng_web_tip_config = "Use [SHIFT+Click] to run in Debug mode";

            // Both pickers share this list. It is created here so that the pickup callbacks and
            // EndPicker never see null.
            PickedObjects = new List<object>();

            InitializeComponent();
        }

        /// <summary>
        /// Each LNG call gets the current field value as its fallback. With no matching key, a
        /// field keeps whatever text it already holds, English default or earlier translation.
        /// </summary>
        private void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPagePlayer_desc", lng_pageDesc);
            lng_config_rule_errors = LanguageManager.LNG("ucPagePlayer_config_rule_errors", lng_config_rule_errors);
            lng_config_compiler_error = LanguageManager.LNG("ucPagePlayer_config_compiler_error", lng_config_compiler_error);
            lng_config_val_error = LanguageManager.LNG("ucPagePlayer_config_val_error", lng_config_val_error);
            lng_cant_write_css = LanguageManager.LNG("ucPagePlayer_cant_write_css", lng_cant_write_css);
            lng_cant_write_img = LanguageManager.LNG("ucPagePlayer_cant_write_img", lng_cant_write_img);
            lng_header_player = LanguageManager.LNG("ucPagePlayer_lblConfigProcess", lng_header_player);
            lng_header_report = LanguageManager.LNG("ucPagePlayer_lblConfigReport", lng_header_report);
            // Only the player header is applied here; InitializeWebPage switches the label between
            // the player and report headers on each render.
            lblConfigProcess.Text = lng_header_player;

            lng_web_btn_config = LanguageManager.LNG("web_configuration", lng_web_btn_config);
            lng_web_tip_config = LanguageManager.LNG("web_debug_hint", lng_web_tip_config);

            // The help tooltip set here is replaced by SetupLeftButton when the button turns into
            // a back button.
            toolTip1.SetToolTip(btnReload, LanguageManager.LNG("ucPagePlayer_tip_reload", "Reload Input Page\nUse CTRL to open VarWatcher\nUse SHIFT to open in browser"));
            toolTip1.SetToolTip(btnProfile, LanguageManager.LNG("ucPagePlayer_tip_profile", "Import input values from file\nUse SHIFT to export current values"));
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
        }

        /// <summary>
        /// Has to run before OnEnterPage, because InitializeWebPage reads Main, _webBrowser and
        /// both web paths. An exception is only shown in a dialog, so any step after the failing
        /// one is left undone.
        /// </summary>
        public void OnInit(MyEdgeBarControl edgeBarControl)
        {
            try
            {
                Main = edgeBarControl;

                Translate();

                panelPlayerHeader.BackColor = Const.Header_Background_Color;
                lblConfigProcess.ForeColor = Const.Header_Foreground_Color;

                // The resource icons are replaced by brightened copies for the dark theme.
                // SetupLeftButton repeats this for the help icon each time it swaps the image.
                if (Main.Settings.Theme == SE_Theme.Black)
                {
                    btnProfile.Image = (Image)btnProfile.Image.AdjustBrightness(Const.Icon_Brighten_Factor_DarkTeme);
                    btnReload.Image = (Image)btnReload.Image.AdjustBrightness(Const.Icon_Brighten_Factor_DarkTeme);
                    btnHelp.Image = (Image)btnHelp.Image.AdjustBrightness(Const.Icon_Brighten_Factor_DarkTeme);
                }

                // The WebView2 control created here becomes ready asynchronously;
                // InitializeWebPage polls IsBrowserInitialized and retries until it is.
                AddBrowser();

                _webTemplatePath = PathUtil.GetWebTemplatePath();
                _webTargetPath = PathUtil.GetWebTargetPath();
            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }
        }

        /// <summary>
        /// The unit settings are copied into the static unit fields before the page is built. Form
        /// rendering and SetMeasure's unit conversion then use the current length and angle units.
        /// </summary>
        public void OnEnterPage(String options)
        {
            SystemUtil.Trace("OnEnterPage() START");

            HtmlInputManager.lUnitDef = Main.Settings.UOMLength;
            HtmlInputManager.aUnitDef = Main.Settings.UOMAngle;
            SolidEdgeActions.lUnitDef = Main.Settings.UOMLength;
            SolidEdgeActions.aUnitDef = Main.Settings.UOMAngle;

            InitializeWebPage(options);

            SystemUtil.Trace("OnEnterPage() END");
        }
        public void OnLeavePage()
        { }

        public void OnPageEnable(bool enable)
        { }

        /// <summary>
        /// Clears the checker errors and refreshes the data model before rebuilding, so the new
        /// page is compiled from current data. LoadInputProfile also calls this after replacing
        /// LastCommittedValues, so that GetWebPage lays the loaded values over the initial ones.
        /// </summary>
        public void OnReloadPage()
        {
            SystemUtil.Trace("OnReloadPage() START");

            Main.ResetCheckerErrors();

            Main.UpdateDataModel(out String Msg);

            InitializeWebPage("");

            // A status bar message appears only when UpdateDataModel returned text.
            if (!String.IsNullOrEmpty(Msg)) Main.SetSolidEdgeStatusBarMessage(Msg, 5);

            SystemUtil.Trace("OnReloadPage() END");
        }

        public void OnClearPage()
        { }

        /// <summary>
        /// Locking disables all three header buttons. Unlocking does not just re-enable them:
        /// UpdateUI decides from the browser's page state.
        /// </summary>
        public void OnLockPage(bool value)
        {
            if (value)
            {
                btnProfile.Enabled = false;
                btnReload.Enabled = false;
                btnHelp.Enabled = false;
            }
            else
            {
                UpdateUI();
            }
        }

        public void OnTranslatePage()
        {
            Translate();
        }

        public void OnBeforeSave()
        { }

        public void OnSearchNext(String text)
        {
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2005");
        }

        public void OnLicenseChange()
        { }

        /// <summary>
        /// The page cannot save or search, but it can be translated, reloaded and notified.
        /// CanNotify is what lets OnNotifyPage receive selection changes.
        /// </summary>
        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = false;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.CanNotify = true;
            info.PageDesc = lng_pageDesc;
        }

        /// <summary>
        /// The event name is compared in upper case, so any casing of SELECTSETCHANGE matches;
        /// other events are ignored.
        /// </summary>
        public void OnNotifyPage(String eventName, Object eventArg)
        {
            String pn = eventName.ToUpperInvariant();
            switch (pn)
            {
                case "SELECTSETCHANGE":
                    DocEvents_SelectSetChanged(eventArg);
                    break;
            }
        }

        /// <summary>
        /// Reload and help are enabled first and then narrowed by state. While the runner is
        /// active, reload is disabled too, so the page cannot be rebuilt during a run. Profile is
        /// enabled in Player and Completed, the two states SaveInputProfile accepts.
        /// </summary>
        public void UpdateUI()
        {
            btnReload.Enabled = true;
            btnHelp.Enabled = true;

            switch (_webBrowser.GetPageState())
            {
                case E_PAGESTATE.Player:
                case E_PAGESTATE.Completed:
                    btnProfile.Enabled = true;
                    break;
                case E_PAGESTATE.Runner:
                    btnProfile.Enabled = false;
                    btnReload.Enabled = false;
                    break;
                default:
                    btnProfile.Enabled = false;
                    break;
            }
        }

        /// <summary>
        /// This handler is wired to btnHelp. When a page was recorded as offending, the button acts
        /// as Back and clears the record, so the next render shows Help again.
        /// </summary>
        private void btnLeft_Click(object sender, EventArgs e)
        {
            if (!String.IsNullOrEmpty(Main.LastOffendingPage))
            {
                Main.MoveToPage(Main.LastOffendingPage);
                Main.LastOffendingPage = "";
            }
            else
            {
                OnHelp();
            }
        }

        /// <summary>
        /// SHIFT is checked first and returns after dumping the page. CTRL only arms the VarWatcher
        /// flag, after which the normal reload runs and the render chain shows the watcher.
        /// </summary>
        private void btnReload_Click(object sender, EventArgs e)
        {
            if (WinUtility.IsShiftPressed())
            {
                SpawnDebugBrowser();
                return;
            }

            if (WinUtility.IsCtrlPressed())
            {
                // The last continuation in InitializeWebPage reads this flag, shows the watcher
                // once and clears the flag.
                _VarWatcherShowArmed = true;
            }

            if (WinUtility.IsCtrlAltShiftPressed())
            {
                SpawnDebugToolbox();
            }
            else OnReloadPage();

        }

        /// <summary>
        /// Swaps icon, cursor and tooltip between Back and Help. The dark-theme brightening is
        /// applied after choosing the image, because the resource images are the unadjusted ones.
        /// </summary>
        private void SetupLeftButton(bool backMode)
        {
            if (backMode)
            {
                btnHelp.Image = Resources.Undo_16;
                btnHelp.Cursor = System.Windows.Forms.Cursors.Hand;
                toolTip1.SetToolTip(btnHelp, CommonStrings.Back);
            }
            else
            {
                btnHelp.Image = Resources.about;
                btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
                toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            }

            if (Main.Settings.Theme == SE_Theme.Black)
            {
                btnHelp.Image = (Image)btnHelp.Image.AdjustBrightness(Const.Icon_Brighten_Factor_DarkTeme);
            }
        }

        /// <summary>
        /// Detaches the handlers from any earlier proxy, so a replaced proxy cannot raise Submit,
        /// Change or Button into this page. Any old browser control is removed from the panel
        /// before a new WebView2 and its WebBrowserProxyEdge wrapper are created. ResumeLayout is
        /// in finally so the panel's layout resumes even when creation throws.
        /// </summary>
        private void AddBrowser()
        {
            try
            {
                SystemUtil.Trace("AddBrowser() START");
                panelPlayer.SuspendLayout();

                if (_webBrowser != null)
                {
                    _webBrowser.Submit -= _webBrowser_Submit;
                    _webBrowser.Change -= _webBrowser_Change;
                    _webBrowser.Button -= _webBrowser_Button;
                }

                foreach (Control ctrl in panelPlayer.Controls)
                {
                    if (ctrl is WebView2 || ctrl is System.Windows.Forms.WebBrowser) panelPlayer.Controls.Remove(ctrl);
                }

                _browser = new WebView2();
                _webBrowser = new WebBrowserProxyEdge(_browser);
                panelPlayer.Controls.Add(_browser);

                _browser.Dock = DockStyle.Fill;

                // Escape inside the browser cancels a running pick.
                _browser.KeyDown += Browser_KeyDown;
                _webBrowser.Submit += _webBrowser_Submit;
                _webBrowser.Change += _webBrowser_Change;
                _webBrowser.Button += _webBrowser_Button;

                SystemUtil.Trace("AddBrowser() END");


            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }
            finally
            {
                panelPlayer.ResumeLayout();
            }
        }

        private void Browser_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Escape)
            {
                EndPicker();
            }
        }

        /// <summary>
        /// Each call disposes the previous runner after unsubscribing it and builds a new one with
        /// a fresh LogManager. Every configure run therefore gets its own runner and log, and the
        /// old runner's debugger events can no longer reach this page.
        /// </summary>
        private ExpressRunner GetRunner()
        {
            if (_runner != null)
            {
                _runner.DebuggerAttach -= _runner_DebuggerAttach;
                _runner.DebuggerStep -= _runner_DebuggerStep;
                _runner.Dispose();
                _runner = null;
            }

            LogManager lm = new LogManager();
            _runner = new ExpressRunner(Main, lm, _webBrowser);
            _runner.DebuggerAttach += new EventHandler<DebuggerStepEventArgs>(_runner_DebuggerAttach);
            _runner.DebuggerStep += new EventHandler<DebuggerStepEventArgs>(_runner_DebuggerStep);
            return _runner;
        }

        /// <summary>
        /// Passes the action link id of each debugger step to the models page, so that page can
        /// follow the run.
        /// </summary>
        private void _runner_DebuggerStep(object sender, DebuggerStepEventArgs e)
        {
            Main.SignalToModelsPage("DEBUGGER_STEP", e.ActionLinkId);
        }

        /// <summary>
        /// The runner is paused before the switch to the models page, so execution waits there for
        /// debug commands.
        /// </summary>
        private void _runner_DebuggerAttach(object sender, DebuggerStepEventArgs e)
        {
            _runner.SetCommand(ExpressRunner.E_RUNNER_COMMAND.PAUSE);
            Main.SwitchToModelsPage("DEBUG_MODE");
        }

        /// <summary>
        /// Values are committed first, then validated. Whenever UpdateFieldsValidation reports
        /// changes, the submit stops so the user sees the new validation state, and the next submit
        /// repeats the checks. Compiler failures are shown and also stop the submit. Only a form
        /// that passes all checks is cached and run.
        /// </summary>
        private void _webBrowser_Submit(object sender, WebBrowserSubmitEventArgs e)
        {
            CompilerResult result = CompilerResult.Ok();

            // The picker is ended first, so a pending pick cannot write into a field after its
            // value has been committed.
            if (_picker != null) EndPicker();

            Boolean OnChangeActionsReady;

            result = Main.Compiler.SetCommittedInputValues(e.FormState, out Hashtable ci, out OnChangeActionsReady);
            if (result.Failed)
            {
                Main.ShowCompilerResult(result);
                return;
            }

            if (OnChangeActionsReady)
            {
                // When on-change actions are ready, the browser's validation is refreshed; if that
                // changed anything, the run does not start.
                var isUpdated = _webBrowser.UpdateFieldsValidation();
                if (isUpdated) return;
            }

            result = Main.Compiler.PerformValidation(e.FormState, out OnChangeActionsReady);
            if (result.Failed)
            {
                Main.ShowCompilerResult(result);
                return;
            }

            // A second validation refresh after PerformValidation; if it changes the form, the
            // submit ends here too.
            var redo = _webBrowser.UpdateFieldsValidation();
            if (redo) return;

            // do the update now

            Main.Compiler.LastCommittedValues = new Dictionary<string, string>();

            // Builds the cache that GetWebPage restores on the next render. Null, empty and "0"
            // values are skipped, as are READONLY and NOCACHE fields. Example: Width=250, Count=0,
            // Note="" caches only Width=250. The cache is replaced, not merged, so fields skipped
            // now lose any value cached before.
            foreach (string fieldName in ci.Keys)
            {
                object value = ci[fieldName];
                if (value == null) continue;

                string ivalue = value.ToString();
                if (String.IsNullOrEmpty(ivalue)) continue;
                // A "0" counts as no value; such a field falls back to its computed initial value
                // on the next render.
                if (ivalue == "0") continue;

                // do not cache these values
                //  for static texts and readonly fields, and for fields with NOCACHE tag
                InputField fld = Main.Data.GetFieldByName(fieldName);
                if (fld != null)
                {
                    if (fld.Options.IsTagInString("READONLY")) continue;
                    if (fld.Options.IsTagInString("NOCACHE")) continue;
                }

                // The names come from a Hashtable's keys, which are unique, so Add cannot meet a
                // duplicate here.
                Main.Compiler.LastCommittedValues.Add(fieldName, ivalue);
            }

            try
            {
                SystemUtil.Trace("Runner() --> GoConfigure() START");
                var runner = GetRunner();
                // SHIFT held while the submit is handled starts the run in debug mode, matching
                // the start button's tip.
                bool debug = WinUtility.IsShiftPressed();

                // InvokeIfRequired moves the button change onto the control's thread when this
                // handler runs elsewhere. The buttons stay disabled until UpdateUI or the next
                // InitializeWebPage enables them.
                SystemUtil.InvokeIfRequired(this, () =>
                 {
                     btnReload.Enabled = false;
                     btnProfile.Enabled = false;
                 });

                runner.GoConfigure(debug, false);
                SystemUtil.Trace("Runner() <-- GoConfigure() END");
            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }

        }

        private void _webBrowser_Change(object sender, WebBrowserChangeEventArgs e)
        {
            /// SCR 15598 
            ///   We keep OnWebBrowserChange from running if there are no VisExp or ValExp or ImpliedValues
            ///   in_order_ to accelerate the GUI responsiveness. 
            ///   
            try
            {
                // If any of these lookups throws, the exception is swallowed and the full
                // recompute below runs anyway, so errors here never skip an update.
                var fieldsWithVisExp = Main.Data.FieldsWithVisibilityExp(true);
                var fieldsWithValExp = Main.Data.FieldsWithValidationExp();
                var fieldsWithImplExp = Main.Data.FieldsWithImpliedValueExp();
                if (fieldsWithVisExp.Count == 0 && fieldsWithValExp.Count == 0 && fieldsWithImplExp.Count == 0) return;
            }
            catch (Exception)
            {
            }

            OnWebBrowserChange(e);
        }

        /// <summary>
        /// Reads the whole form from the browser rather than just the changed field, commits it,
        /// and then takes one of two paths. Ready on-change actions only refresh validation.
        /// Otherwise UpdateIteration repeats until nothing new comes out, then values and
        /// visibility are pushed to the browser and validation runs. Compiler failures return
        /// silently here, unlike Submit. The finally block clears the hourglass and refreshes an
        /// active VarWatcher on every path, early returns included.
        /// </summary>
        private void OnWebBrowserChange(WebBrowserChangeEventArgs e)
        {
            SystemUtil.Trace("OnWebBrowserChange() START");
            CompilerResult result = CompilerResult.Ok();

            try
            {
                _webBrowser.SetHourglass(true);

                var formState = _webBrowser.FormState();

                result = Main.Compiler.SetCommittedInputValues(formState, out Hashtable ci, out bool OnChangeActionsReady);
                if (result.Failed) return;

                if (OnChangeActionsReady)
                {
                    _webBrowser.UpdateFieldsValidation();
                    _webBrowser.DoIdle();
                    return;
                }

                Boolean Recalc;
                // The pass limit bounds expressions that keep producing new outputs. If every pass
                // reports new outputs, the loop runs exactly 10 times and continues with the last
                // values; if the third pass reports none, it stops after three.
                int tooManyLoops = 10;
                do
                {
                    result = UpdateIteration(formState, e.FieldName, out Recalc);
                    if (result.Failed) return;

                    tooManyLoops--;
                } while (Recalc && tooManyLoops > 0);


                // The browser is updated once after the loop, not after every pass.
                _webBrowser.UpdateFieldsValueAndVisibility();
                _webBrowser.DoIdle();


                result = Main.Compiler.PerformValidation(formState, out OnChangeActionsReady);
                if (result.Failed) return;

                var isUpdated = _webBrowser.UpdateFieldsValidation();
                if (isUpdated) return;
            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }
            finally
            {
                _webBrowser.SetHourglass(false);
                if (Main.Compiler.IsVarWatcherActive())
                {
                    Main.Compiler.UpdateVarWatcher();
                }

                SystemUtil.Trace("OnWebBrowserChange() END");
            }
        }

        /// <summary>
        /// Lists "name=value" pairs from the live browser state using each field's Name rather than
        /// the dictionary key; a field Width with current value 250 gives "Width=250".
        /// </summary>
        public List<String> FormState
        {
            get
            {
                var formState = _webBrowser.FormState();
                var ret = new List<String>();
                foreach (var fieldState in formState.Values)
                {
                    ret.Add(fieldState.field.Name + "=" + fieldState.CurrentValue);
                }
                return ret;
            }
        }

        /// <summary>
        /// Runs initial values, implied values and visibility in that fixed order on the same
        /// formState. NeedRecalc becomes true if any stage reports new outputs. The first failure
        /// returns at once, and NeedRecalc may already be true from an earlier stage by then.
        /// </summary>
        private CompilerResult UpdateIteration(Dictionary<string, WebFormFieldState> formState, string ChangedField, out Boolean NeedRecalc)
        {
            NeedRecalc = false;
            CompilerResult r = CompilerResult.Ok();
            Boolean newOutputs;

            r = Main.Compiler.ComputeInitialValues(formState, ChangedField, out newOutputs);
            if (r.Failed) return r;
            if (newOutputs) NeedRecalc = true;

            r = Main.Compiler.ComputeImpliedValues(formState, ChangedField, out newOutputs);
            if (r.Failed) return r;
            if (newOutputs) NeedRecalc = true;

            r = Main.Compiler.ComputeVisibilityFlags(formState, out newOutputs);
            if (r.Failed) return r;
            if (newOutputs) NeedRecalc = true;

            return r;

        }

        //
        //  Button Action
        //
        private void _webBrowser_Button(object sender, WebBrowserButtonEventArgs e)
        {
            // Routes on the button string's prefix. INP:, MDL:, ACT: and RUL: pass the whole
            // string to MoveToPage for the target page. BTN:action:field starts a picker; for
            // example "BTN:MEASURE_ANG:Angle1" starts an angle measure for field Angle1. The
            // prefixes differ, so at most one branch runs.
            try
            {
                SystemUtil.Trace("OnWebBrowserButton() START");
                if (e.Button.StartsWith("INP:"))
                {
                    Main.MoveToPage("PAGE_INPUTS", e.Button);
                }
                if (e.Button.StartsWith("MDL:"))
                {
                    Main.MoveToPage("PAGE_MODELS", e.Button);
                }
                if (e.Button.StartsWith("ACT:"))
                {
                    Main.MoveToPage("PAGE_MODELS", e.Button);
                }
                if (e.Button.StartsWith("RUL:"))
                {
                    Main.MoveToPage("PAGE_RULES", e.Button);
                }
                if (e.Button.StartsWith("BTN:"))
                {
                    string btn = e.Button.Substring(4);
                    // A BTN: string without a second colon has no field name and is ignored.
                    if (!btn.Contains(":")) return;
                    string action = btn.Split(":".ToCharArray())[0];
                    // Only the first two segments are used: "MODEL_PICK:A:B" targets field A.
                    string FieldName = btn.Split(":".ToCharArray())[1];

                    switch (action.ToUpperInvariant())
                    {
                        case "MEASURE_DIM":
                            DoMeasurePicker(FieldName, false);
                            break;
                        case "MEASURE_ANG":
                            DoMeasurePicker(FieldName, true);
                            break;
                        case "MODEL_PICK":
                            DoModelPicker(FieldName, false);
                            break;
                        case "MODEL_PICK_MULTI":
                            DoModelPicker(FieldName, true);
                            break;
                        default:
                            // An action not listed above only produces a warning; no picker
                            // starts.
                            Main.ShowWarningDialog("Unknown button action: " + action);
                            break;
                    }
                }



            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }
            finally
            {
                SystemUtil.Trace("OnWebBrowserButton() END");
            }

        }

        /// <summary>
        /// Rebuilds the page only when an input's initial or implied expression text contains
        /// GetSelectedCount(), because selection changes can affect only such expressions. Changes
        /// during a configuration run are ignored.
        /// </summary>
        private void DocEvents_SelectSetChanged(object SelectSet)
        {
            if (SelectSet == null) return;

            if (Main.IsConfigRunning) return;

            Boolean UsesGetSelectedCount = Main.Data.Inputs.Any(inp => inp.InitialValue.Contains("GetSelectedCount()") || inp.ImpliedValue.Contains("GetSelectedCount()"));
            if (UsesGetSelectedCount)
            {
                InitializeWebPage("");
            }

        }

        /// <summary>
        /// Can be entered from any thread and at any time. A disposed control returns. A call off
        /// the UI thread re-invokes itself there. A browser that is not ready yet is retried after
        /// 500 ms, and the retry re-enters here, where the InvokeRequired check brings it back to
        /// the UI thread. Only then is the page copied, navigated and rendered.
        /// </summary>
        private void InitializeWebPage(String options)
        {
            try
            {
                SystemUtil.Trace("InitializeWebPage(" + options + ") START");

                if (IsDisposed)
                {
                    return;
                }
                if (InvokeRequired)
                {
                    SystemUtil.Trace("InitializeWebPage(" + options + ") --> Invoke on UI thread");
                    SystemUtil.InvokeIfRequired(this, () => InitializeWebPage(options));
                    return;
                }

                if (!_webBrowser.IsBrowserInitialized())
                {

                    SystemUtil.Trace("WebBrowser not initialized --> Reschedule InitializeWebPage");
                    // DoEvents runs before each retry. The loop repeats every 500 ms until
                    // IsBrowserInitialized returns true or the control is disposed.
                    Task.Delay(TimeSpan.FromMilliseconds(500)).ContinueWith(o =>
                    {
                        Application.DoEvents();
                        InitializeWebPage(options);
                    });

                    return;
                }

                _webBrowser.DoIdle();
                _webBrowser.DoIdle();
                _webBrowser.DoIdle();
                _webBrowser.DoIdle();
                _webBrowser.DoIdle();

                // A render still running makes this call a no-op, so overlapping reloads and
                // selection changes are dropped rather than queued.
                if (_webRenderer != null && !_webRenderer.IsCompleted)
                {
                    SystemUtil.Trace("WebRender not completed --> Return");
                    return;
                }

                if (Main.IsConfigRunning)
                {
                    SystemUtil.Trace("Config is running --> Return");
                    return;
                }

                _webBrowser.InitializeWebPage();

                // optimize is true, so only templates newer than their copies are recopied, except
                // the three player image and style files.
                CopyWebPlayerToTargetTempFolder(true);

                // A recorded offending page turns the left button into Back for this render.
                if (!String.IsNullOrEmpty(Main.LastOffendingPage))
                {
                    SetupLeftButton(true);
                }
                else
                {
                    SetupLeftButton(false);
                }


                // Report mode shows the last compiler result as an error page and skips building
                // the form entirely.
                if (options == "SHOW_COMPILER_RESULT")
                {
                    lblConfigProcess.Text = lng_header_report;
                    var htmlPage = HtmlInputManager.CreateHtmlCompilerErrors(Main.LastCompilerResult, lng_config_rule_errors);
                    _webBrowser.EmitWebPageHtml(htmlPage, _webTargetPath);
                    return;
                }


                // render input page now !!
                lblConfigProcess.Text = lng_header_player;
                // The watcher is hidden on every form render and reappears only when
                // _VarWatcherShowArmed is set.
                Main.Compiler.HideVarWatcher();


                string playerFile = Path.Combine(_webTargetPath, "player.htm");
                // Checked here and again in GetWebPage; a missing player.htm shows an error page
                // in place of the form.
                if (!File.Exists(playerFile))
                {
                    var htmlPage = HtmlInputManager.CreateMissingPlayerFileError(playerFile);
                    _webBrowser.EmitWebPageHtml(htmlPage, _webTargetPath);
                    return;
                }

                // Navigation starts before the form data is built, so loading the page overlaps
                // the background work.
                _webBrowser.NavigateToFile(playerFile);

                // Re-enabling here undoes the disable done by Submit once a new form is shown.
                btnReload.Enabled = true;
                btnProfile.Enabled = true;

                // Runs after GetWebPage. A failed result may carry both an error page and an
                // exception, since GetWebPage's catch sets both; either or both are shown. A good
                // result fills the loaded page with the generated controls, form state and
                // translated start button texts.
                Action<WebPageRenderer> DoRender = ((x) =>
                {
                    SystemUtil.Trace("DoRender START.");
                    if (x.IsOk == false)
                    {
                        if (x.HtmlErrorPage != null) _webBrowser.EmitWebPageHtml(x.HtmlErrorPage, _webTargetPath);
                        if (x.Exception != null)
                        {
                            this.ShowExceptionDialog(x.Exception);
                        }
                    }
                    else
                    {
                        _webBrowser.SetupHtmlForm(x.HtmlControls, x.FormState, lng_web_btn_config, lng_web_tip_config);
                    }
                    SystemUtil.Trace("DoRender END.");
                });

                // Three chained steps: GetWebPage on a pool thread, then a wait for navigation
                // followed by DoRender, then the armed watcher and the flag reset. _webRenderer
                // holds the end of the chain, so the IsCompleted check above is true only when all
                // three have finished. Plain ContinueWith runs each step even when the one before
                // it faulted.
                _webRenderer = Task.Factory.StartNew(() =>
                {
                    SystemUtil.Trace("--- WebRender START");
                    Main.IsWebPageRendering = true;
                    var ret = GetWebPage();
                    return ret;

                }).ContinueWith((x) =>
                {
                    SystemUtil.Trace("--- WebRender ContinueWith --> DoRender");
                    // At most 25 waits of 200 ms, about 5 seconds; after that DoRender runs even
                    // if navigation has not finished.
                    int loops = 25;
                    while (!_webBrowser.IsNavigationCompleted() && loops > 0)
                    {
                        SystemUtil.Trace("--- WebRender Navigation Completed Wait");
                        Thread.Sleep(200);
                        loops--;
                    }
                    DoRender(x.Result);

                }).ContinueWith((x) =>
                {
                    SystemUtil.Trace("--- WebRender ContinueWith --> ShowVarWatcher");
                    if (_VarWatcherShowArmed)
                    {
                        Main.Compiler.ShowVarWatcher(Main.Window);
                        _VarWatcherShowArmed = false;
                    }
                    _webBrowser.DoIdle();
                    Main.IsWebPageRendering = false;
                    SystemUtil.Trace("--- WebRender END");
                });

                // This callback runs once the chain ends, even when the last continuation throws,
                // so IsWebPageRendering never stays true. ConfigureAwait(true) posts it to the
                // captured synchronization context when there is one.
                _webRenderer.ConfigureAwait(true).GetAwaiter().OnCompleted(() =>
                {
                    Main.IsWebPageRendering = false;
                    SystemUtil.Trace("--- WebRender  OnCompleted");
                });

            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }
            finally
            {
                SystemUtil.Trace("InitializeWebPage(" + options + ") END");
            }

        }

        private partial class WebPageRenderer
        {
        }

        /// <summary>
        /// Runs on the background render task and reports every failure through the returned object
        /// instead of throwing. Each step that fails sets HtmlErrorPage and returns with IsOk still
        /// false. IsOk is set only after all steps succeed: compile, initial values, cached-value
        /// overlay, form state construction, initial and implied values, commit, visibility, HTML
        /// generation.
        /// </summary>
        private WebPageRenderer GetWebPage()
        {
            var r = new WebPageRenderer();

            SystemUtil.Trace("GetWebPage START");

            CompilerResult result = null;
            try
            {
                // check whether player.htm exists
                result = null;
                string playerFile = Path.Combine(_webTargetPath, "player.htm");
                if (!File.Exists(playerFile))
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateMissingPlayerFileError(playerFile);
                    return r;
                }
                r.PlayerFile = playerFile;

                result = Main.Compiler.CompileDataModelForInput();
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_compiler_error);
                    return r;
                }

                // Initial values come back as strings keyed by field name; the cache overlay below
                // and the form state lookups read from this dictionary.
                result = Main.Compiler.ComputeInitialValuesAsString(out Dictionary<string, string> initialValue);
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_val_error);
                    return r;
                }

                // Cached values override or extend the initial ones. Example: initial {Width=100},
                // cache {Width=250, Extra=x} gives {Width=250, Extra=x}. NOCACHE fields and empty
                // cached values are skipped. The keys are copied with ToArray before the loop.
                if (Main.Compiler.LastCommittedValues != null && Main.Compiler.LastCommittedValues.Count > 0)
                {
                    foreach (string fldName in Main.Compiler.LastCommittedValues.Keys.ToArray())
                    {
                        InputField fld = Main.Data.GetFieldByName(fldName);
                        if (fld != null && fld.Options.Contains("NOCACHE"))
                        {
                            // do not cache these values
                            continue;
                        }

                        string ivalue = Main.Compiler.LastCommittedValues[fldName];

                        if (String.IsNullOrEmpty(ivalue)) continue;

                        if (initialValue.ContainsKey(fldName))
                        {
                            initialValue[fldName] = ivalue;
                        }
                        else
                        {
                            initialValue.Add(fldName, ivalue);
                        }
                    }
                }

                // assume field values of last time (or initial ones)
                r.FormState = new Dictionary<string, WebFormFieldState>();


                // Each input gets a state keyed by its variabilized name, starting from the merged
                // value or "" with CurrentValue equal to InitialValue. All fields start visible
                // until ComputeVisibilityFlags runs. Two inputs with the same variabilized name
                // make Add throw, and the catch turns that into an error page.
                foreach (InputField field in Main.Data.InputsOrdered())
                {
                    WebFormFieldState state = new WebFormFieldState()
                    {
                        field = field,
                        InitialValue = initialValue.ContainsKey(field.VariabilizedName()) ? initialValue[field.VariabilizedName()] : "",
                        Visibile = true,
                    };
                    state.CurrentValue = state.InitialValue;
                    r.FormState.Add(field.VariabilizedName(), state);

                    // Fields with a value list get a per-value visibility map keyed by each
                    // value's string form, all true at first. A repeated string form makes
                    // ToDictionary throw into the catch.
                    if (field.HasValues())
                    {
                        state.ValueVisibile = field.Values.ToDictionary(k => k.Value.ToString(), v => true);
                    }

                }

                // compute (initial) field values

                Boolean NewInputsAvailable;

                result = Main.Compiler.ComputeInitialValues(r.FormState, /*changedField*/ string.Empty, out NewInputsAvailable);
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_val_error);
                    return r;
                }

                result = Main.Compiler.ComputeImpliedValues(r.FormState, /*changedField*/ string.Empty, out NewInputsAvailable);
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_val_error);
                    return r;
                }

                // Commits the computed values so the compiler's inputs match what the form will
                // show. When new inputs become available, the browser's validation is refreshed
                // before visibility is computed.
                result = Main.Compiler.SetCommittedInputValues(r.FormState, out Hashtable chgedInputValues, out NewInputsAvailable);
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_val_error);
                    return r;
                }

                if (NewInputsAvailable)
                {
                    _webBrowser.UpdateFieldsValidation();
                }

                result = Main.Compiler.ComputeVisibilityFlags(r.FormState, out NewInputsAvailable);
                if (result.Failed)
                {
                    r.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(result, lng_config_val_error);
                    return r;
                }

                // The HTML is built only after all compiler passes succeeded, from the same form
                // state that DoRender hands to the browser.
                r.HtmlControls = HtmlInputManager.CreateHtmlForm(Main.Data, r.FormState);

                r.IsOk = true;


            }
            catch (Exception ex)
            {
                // show error page
                r.HtmlErrorPage = HtmlInputManager.CreateHtmlExceptionError("", ex, lng_config_val_error);
                r.Exception = ex;
            }
            finally
            {
                SystemUtil.Trace("GetWebPage END");
            }

            return r;

        }


        /// <summary>
        /// SHIFT+Reload writes the current browser content to player_debug.htm in the target
        /// folder, next to the other player files.
        /// </summary>
        private void SpawnDebugBrowser()
        {
            string tempHtmlFile = Path.Combine(_webTargetPath, "player_debug.htm");

            // flush browser content into file
            _webBrowser.SaveHtmlPage(tempHtmlFile, true);

        }

        /// <summary>
        /// Dev tools exist only for the WebBrowserProxyEdge proxy; any other proxy type does
        /// nothing here.
        /// </summary>
        private void SpawnDebugToolbox()
        {
            if (_webBrowser is WebBrowserProxyEdge)
            {
                ((WebBrowserProxyEdge)_webBrowser).ShowDevToolWindow();
            }
        }

        /// <summary>
        /// Refreshes the target folder from the template folder, then overwrites the player style
        /// and images with resources from the design data when present. Materials from mtl and xmtl
        /// resources are imported into the host application through temp files. Write and import
        /// failures produce warnings, and processing continues.
        /// </summary>
        private void CopyWebPlayerToTargetTempFolder(Boolean optimize)
        {
            if (!Directory.Exists(_webTargetPath))
            {
                Directory.CreateDirectory(_webTargetPath);
            }

            FileResourceItem resCss;
            FileResourceItem resPng;
            FileResourceItem resJpg;

            // copy all files from template folder to temporary target folder

            foreach (var tmplFile in Directory.GetFiles(_webTemplatePath))
            {
                String targetFile = Path.Combine(_webTargetPath, Path.GetFileName(tmplFile));

                Boolean targetFileExists = File.Exists(targetFile);

                // With optimize, a target newer than its template is kept, except player.css,
                // player.png and player.jpg. Those are always recopied so a resource removed from
                // the design data falls back to the template file. Example: an older template
                // app.js is skipped, while player.css is copied regardless.
                if (optimize & targetFileExists && File.GetLastWriteTime(targetFile) > File.GetLastWriteTime(tmplFile))
                {
                    switch (Path.GetFileName(tmplFile))
                    {
                        case "player.css":
                        case "player.png":
                        case "player.jpg":
                            break;
                        default:
                            continue;
                    }
                }

                if (targetFileExists)
                {
                    // Clearing attributes lets File.Copy with overwrite replace a read-only target
                    // instead of failing.
                    File.SetAttributes(targetFile, FileAttributes.Normal);
                }

                // do the copy
                File.Copy(tmplFile, targetFile, true);

            }

            // customize target player css (if given)
            resCss = Main.Data.FindResourceFile("player.css");
            // A player.css resource in the design data replaces the template copy just written; a
            // failed SaveAs only warns.
            if (resCss != null)
            {
                var playercss = Path.Combine(_webTargetPath, "player.css");
                if (!resCss.SaveAs(playercss, true))
                {
                    this.ShowWarningDialog(String.Format(lng_cant_write_css, "player.css"));
                }
            }

            // customize target player image (if given)
            resPng = Main.Data.FindResourceFile("player.png");
            if (resPng != null)
            {
                var playerpng = Path.Combine(_webTargetPath, "player.png");
                if (!resPng.SaveAs(playerpng, true))
                {
                    this.ShowWarningDialog(String.Format(lng_cant_write_img, " player.png"));
                }
            }

            // customize target player image (if given)
            resJpg = Main.Data.FindResourceFile("player.jpg");
            if (resJpg != null)
            {
                var playerjpg = Path.Combine(_webTargetPath, "player.jpg");
                if (!resJpg.SaveAs(playerjpg, true))
                {
                    this.ShowWarningDialog(String.Format(lng_cant_write_img, " player.jpg"));
                }
            }

            //
            //  Inject materials
            //

            List<String> mltempfiles = new List<string>();

            // Each material resource is saved to a temp file and imported into materials-RD.mtl of
            // the host application. A failed import warns and moves on to the next resource.
            List<FileResourceItem> reslibMaterials = Main.Data.FindResourcesByExt("mtl");
            if (reslibMaterials != null && reslibMaterials.Count() > 0)
            {
                foreach (var resMaterials in reslibMaterials)
                {
                    string tempPath = resMaterials.SaveAsTempFile(false, true);
                    mltempfiles.Add(tempPath);

                    if (!SolidEdgeUtil.ImportMaterialsByFile(Main.SEApp, tempPath, "materials-RD.mtl", out string Errors))
                    {
                        this.ShowWarningDialog("ImportMaterialByFile(" + resMaterials.Name + "): " + Errors);
                        continue;
                    }
                }
            }

            // xmtl resources go through the same import into the same library as the mtl ones.
            List<FileResourceItem> reslibXMaterials = Main.Data.FindResourcesByExt("xmtl");
            if (reslibXMaterials != null && reslibXMaterials.Count() > 0)
            {
                foreach (var resMaterials in reslibXMaterials)
                {
                    string tempPath = resMaterials.SaveAsTempFile(false, true);
                    mltempfiles.Add(tempPath);

                    if (!SolidEdgeUtil.ImportMaterialsByFile(Main.SEApp, tempPath, "materials-RD.mtl", out string Errors))
                    {
                        this.ShowWarningDialog("ImportMaterialByFile(" + resMaterials.Name + "): " + Errors);
                        continue;
                    }
                }
            }

            // The temp files are deleted only after every import has run, including the failed
            // ones.
            foreach (var f in mltempfiles)
            {
                File.Delete(f);
            }

        }

        /// <summary>
        /// SHIFT saves the current values to a file; a plain click loads values from one.
        /// </summary>
        private void btnProfile_Click(object sender, EventArgs e)
        {
            if (WinUtility.IsShiftPressed())
            {
                SaveInputProfile();
            }
            else
            {
                LoadInputProfile();
            }
        }

        /// <summary>
        /// Static, so every instance shares it. It starts empty, defaults to Main.AsmPath, and then
        /// follows the folder of the last chosen profile file.
        /// </summary>
        private static String initProfileDir = String.Empty;

        /// <summary>
        /// Works in Player and Completed state only. Player saves the live form values; Completed
        /// saves the values cached at submit. The file is UTF-16 text: a [VALUES] line, then one
        /// key=value line per entry; {Width=250, Mode=A} writes [VALUES], Width=250, Mode=A.
        /// </summary>
        private void SaveInputProfile()
        {
            try
            {
                E_PAGESTATE pageState = _webBrowser.GetPageState();
                if (pageState != E_PAGESTATE.Player && pageState != E_PAGESTATE.Completed) return;

                if (String.IsNullOrEmpty(initProfileDir)) initProfileDir = Main.AsmPath;

                saveFileDialog1.Filter = LanguageManager.LNG("ucPagePlayer_input_vals", "Input Values (*.dat)|*.dat");
                saveFileDialog1.Title = LanguageManager.LNG("ucPagePlayer_save_vals", "Save input values to file");
                saveFileDialog1.AutoUpgradeEnabled = true;
                saveFileDialog1.CheckPathExists = true;
                saveFileDialog1.OverwritePrompt = true;
                saveFileDialog1.InitialDirectory = initProfileDir;

                DialogResult res = saveFileDialog1.ShowDialog(Main.Window);
                if (res != DialogResult.OK) return;

                string path = saveFileDialog1.FileName;
                string content = "[VALUES]" + Environment.NewLine;

                initProfileDir = Path.GetDirectoryName(path);

                Dictionary<string, string> values;
                // A Completed page has no live form to read, so the values cached by the last
                // submit are used.
                if (pageState == E_PAGESTATE.Player) values = _webBrowser.GetFormValues(); else values = Main.Compiler.LastCommittedValues;
                if (values == null || values.Count == 0)
                {
                    this.ShowWarningDialog("Current input has no value to save.");
                    return;
                }

                foreach (string key in values.Keys)
                {
                    string line = key + "=" + values[key] + Environment.NewLine;
                    content = content + line;
                }

                File.WriteAllText(path, content, Encoding.Unicode);
                this.ShowInfoDialog(LanguageManager.LNG("ucPagePlayer_vals_saved", "Input values saved."));

            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }

        }

        /// <summary>
        /// Works in Player state only. The file's key=value pairs replace LastCommittedValues, and
        /// OnReloadPage then renders them over the initial values. Lines without = are skipped, the
        /// [VALUES] header among them, and each line splits at its first =, so "Expr=a=b" gives key
        /// Expr and value "a=b".
        /// </summary>
        private void LoadInputProfile()
        {
            try
            {
                if (_webBrowser.GetPageState() != E_PAGESTATE.Player) return;

                if (String.IsNullOrEmpty(initProfileDir)) initProfileDir = Main.AsmPath;

                openFileDialog1.Filter = LanguageManager.LNG("ucPagePlayer_input_vals", "Input Values (*.dat)|*.dat");
                openFileDialog1.Title = LanguageManager.LNG("ucPagePlayer_load_vals", "Load input values from file");
                openFileDialog1.AutoUpgradeEnabled = true;
                openFileDialog1.CheckFileExists = true;
                // Clearing FileName drops the designer default and any earlier selection from the
                // dialog.
                openFileDialog1.FileName = null;
                openFileDialog1.InitialDirectory = initProfileDir;

                DialogResult res = openFileDialog1.ShowDialog(Main.Window);
                if (res != DialogResult.OK) return;

                string path = openFileDialog1.FileName;
                String[] lines = File.ReadAllLines(path);
                // An empty file returns before the cache is touched.
                if (lines.Length == 0) return;

                initProfileDir = Path.GetDirectoryName(path);

                // From here on the old cache is gone. A file with no key=value lines leaves it
                // empty and skips the reload, and a repeated key makes Add throw into the
                // exception dialog.
                Main.Compiler.LastCommittedValues = new Dictionary<string, string>();

                foreach (String line in lines)
                {
                    if (!line.Contains("=")) continue;
                    string key = line.Split("=".ToCharArray(), 2)[0];
                    string value = line.Split("=".ToCharArray(), 2)[1];
                    Main.Compiler.LastCommittedValues.Add(key, value);
                }

                if (Main.Compiler.LastCommittedValues.Count == 0) return;

                OnReloadPage();

            }
            catch (Exception ex)
            {
                this.ShowExceptionDialog(ex);
            }

        }



        /// <summary>
        /// Needs a known field. Any running picker is ended first. CTRL+click clears the field and
        /// starts no picker. Otherwise the pickup callback collects two objects: the first is
        /// highlighted and the status bar asks for the second; when the second arrives, SetMeasure
        /// writes the result and the picker ends. Null picks are ignored.
        /// </summary>
        public void DoMeasurePicker(String FieldName, bool angle)
        {
            if (String.IsNullOrEmpty(FieldName)) return;

            InputField iField = Main.Data.GetFieldByName(FieldName);
            if (iField == null) return;

            EndPicker();

            if (WinUtility.IsCtrlPressed())
            {
                SetFieldValue(FieldName, "");
            }
            else
            {

                Action funcFinish = new Action(() =>
                {
                    EndPicker();
                });

                Action<object> funcPickup = new Action<object>((obj) =>
                {
                    if (obj == null) return;

                    // A pick arriving when two objects are already held matches no case and is not
                    // added; the count check below still sees more than one object.
                    switch (PickedObjects.Count())
                    {

                        // was it first selected?
                        case 0:
                            PickedObjects.Add(obj);
                            Main.Highlight(obj, true);
                            if (angle)
                            {
                                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Angl_PickSecondPoint, 0);
                            }
                            else
                            {
                                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Dist_PickSecondPoint, 0);
                            }
                            break;
                        // was it second selected?
                        case 1:
                            PickedObjects.Add(obj);
                            Main.Highlight(obj, false);
                            break;
                    }

                    // must have first and second objects selected
                    if (PickedObjects.Count() > 1)
                    {
                        SetMeasure(PickedObjects, iField, angle);
                        EndPicker();
                    }
                });


                // The cross cursor stays until EndPicker restores the normal one.
                Main.CursorCross();

                _picker = new MousePickerManager(Main.SEApp, funcPickup, funcFinish);
                if (angle)
                {
                    _picker.StartCommand(PickerMode.measure_angles);
                    Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Angl_PickFirstPoint, 0);
                }
                else
                {
                    _picker.StartCommand(PickerMode.measure_lengths);
                    Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Dist_PickFirstPoint, 0);
                }
            }
        }


        /// <summary>
        /// Needs a known field and ends any running picker. CTRL+click clears the field. Each pick
        /// is appended and highlighted, and the field is rewritten with all names so far. Single
        /// mode ends after the first pick; multi mode continues until the finish callback or
        /// Escape. Both modes use the same picker mode and differ only in the status text.
        /// </summary>
        public void DoModelPicker(String FieldName, bool Multi)
        {
            if (String.IsNullOrEmpty(FieldName)) return;

            InputField iField = Main.Data.GetFieldByName(FieldName);
            if (iField == null) return;

            EndPicker();

            if (WinUtility.IsCtrlPressed())
            {
                SetFieldValue(FieldName, "");
            }
            else
            {
                Action funcFinish = new Action(() =>
                {
                    EndPicker();
                });

                Action<object> funcPickup = new Action<object>((obj) =>
                {
                    if (obj == null) return;

                    switch (PickedObjects.Count())
                    {

                        // was it first selected?
                        case 0:
                            PickedObjects.Add(obj);
                            Main.Highlight(obj, true);
                            break;
                        // was it a further one selected?
                        default:
                            PickedObjects.Add(obj);
                            Main.Highlight(obj, false);
                            break;
                    }

                    // Called on every pick, so in multi mode the field always shows the running
                    // list.
                    SetModels(PickedObjects, iField, Multi);

                    if (!Multi)
                    {
                        EndPicker();
                    }

                });

                _picker = new MousePickerManager(Main.SEApp, funcPickup, funcFinish);
                if (Multi)
                {
                    _picker.StartCommand(PickerMode.models);
                    Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Modl_PickMultiModel, 0);
                }
                else
                {
                    _picker.StartCommand(PickerMode.models);
                    Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Modl_PickSingleModel, 0);
                }
            }
        }

        /// <summary>
        /// Acts only when exactly two objects are held; fewer return without change. A failed
        /// measurement breaks out and leaves the field untouched. A successful one is converted
        /// from database units to the units set in OnEnterPage and rounded to 2 decimals, so
        /// 12.3456 becomes 12.35. The unit description is appended when the field allows units.
        /// </summary>
        private void SetMeasure(List<object> PickedObjects, InputField iField, bool angle)
        {
            try
            {
                switch (PickedObjects.Count())
                {
                    case 0:
                        return;
                    case 1:
                        return;
                    case 2:
                        object obj1 = PickedObjects[0];
                        object obj2 = PickedObjects[1];
                        if (obj1 == null || obj2 == null) return;

                        String sUnitDef = String.Empty;
                        String fName = iField.Name;
                        double sValue = 0;
                        // The ALLOWUOM tag in the field's options decides whether the unit
                        // description is appended to the value.
                        Boolean addUOM = iField.Options.SafeContains(Const.Tag_Input_ALLOWUOM);

                        if (angle)
                        {
                            if (!SolidEdgeUtil.MeasureAngle(Main.KeyContext, obj1, obj2, null, out sValue)) break;
                            sValue = Math.Round(UOMUtil.Value_Database_To_Unit(sValue, SolidEdgeUtil.E_UType.Angle, HtmlInputManager.lUnitDef, HtmlInputManager.aUnitDef), 2); ;
                            if (addUOM) sUnitDef = SystemUtil.GetDescriptionFromEnum(HtmlInputManager.aUnitDef);
                        }
                        else
                        {
                            if (!SolidEdgeUtil.MeasureDistance(Main.KeyContext, obj1, obj2, out sValue)) break;
                            sValue = Math.Round(UOMUtil.Value_Database_To_Unit(sValue, SolidEdgeUtil.E_UType.Length, HtmlInputManager.lUnitDef, HtmlInputManager.aUnitDef), 2);
                            if (addUOM) sUnitDef = SystemUtil.GetDescriptionFromEnum(HtmlInputManager.lUnitDef);
                        }

                        String fValue = sValue.ValToStr() + sUnitDef;
                        SetFieldValue(fName, fValue);

                        break;
                }
            }
            catch (Exception ex)
            {
                Main.ShowExceptionDialog(ex);
            }
        }


        /// <summary>
        /// Collects a model moniker for each picked object, drops empty ones and duplicates, and
        /// joins the rest with line breaks; picks A, B, A give "A" and "B" on two lines. If no
        /// moniker is found, the field is set to an empty string.
        /// </summary>
        private void SetModels(List<object> PickedObjects, InputField iField, Boolean multi)
        {
            try
            {
                if (PickedObjects.Count() == 0) return;

                List<String> modelNames = new List<String>();

                foreach (Object obj in PickedObjects)
                {
                    string m = SolidEdgeUtil.GetModelMoniker(Main.KeyContext, obj, true);
                    if (!String.IsNullOrEmpty(m))
                    {
                        modelNames.Add(m);
                    }
                }

                string fName = iField.Name;
                string fValue = String.Join(Environment.NewLine, modelNames.Distinct().ToArray());
                SetFieldValue(fName, fValue);

            }
            catch (Exception ex)
            {
                Main.ShowExceptionDialog(ex);
            }

        }

        /// <summary>
        /// Writes the value into the browser, updates the field's CurrentValue in the form state,
        /// and runs the same recompute as a user edit. Calling OnWebBrowserChange directly skips
        /// the expression-count check in _webBrowser_Change. The indexer throws when field is not a
        /// key of the form state.
        /// </summary>
        private void SetFieldValue(string field, string value)
        {
            _webBrowser.SetFieldValue(field, value);

            // trigger event for changed field's visib. and enab. test
            var formState = _webBrowser.FormState();
            var variabilizedName = formState[field];
            // The old value is read before it is overwritten, so the change event gets both the
            // old and the new value.
            var oldValue = variabilizedName.CurrentValue;
            variabilizedName.CurrentValue = value;
            OnWebBrowserChange(new WebBrowserChangeEventArgs(field, oldValue, value));
        }

        /// <summary>
        /// Clears the picks and highlights, disposes any picker, and restores the status bar text
        /// and cursor. The null check on the dispose also lets it run when no picker is active.
        /// </summary>
        private void EndPicker()
        {
            PickedObjects.Clear();
            Main.ClearHighlight();
            if (_picker != null) _picker.Dispose(); _picker = null;
            Main.SEApp.StatusBar = lng_pageDesc;
            Main.CursorNormal();
        }


        /// <summary>
        /// Releases resources in dependency order: picker first, then the proxy after its handlers
        /// are detached, the browser control, the runner and the render task; Main is dropped last.
        /// All exceptions are swallowed so that Dispose always goes on to the designer components
        /// and the base class.
        /// </summary>
        private void PageDispose(Boolean disposing)
        {
            try
            {
                if (disposing)
                {
                    if (_picker != null)
                    {
                        EndPicker();
                    }

                    if (_webBrowser != null)
                    {
                        _webBrowser.Submit -= _webBrowser_Submit;
                        _webBrowser.Change -= _webBrowser_Change;
                        _webBrowser.Button -= _webBrowser_Button;

                        _webBrowser.Dispose();
                        _webBrowser = null;
                    }
                    if (_browser != null)
                    {
                        _browser.KeyDown -= Browser_KeyDown;
                        _browser.Dispose();
                        _browser = null;
                    }

                    if (_runner != null)
                    {
                        _runner.DebuggerAttach -= _runner_DebuggerAttach;
                        _runner.DebuggerStep -= _runner_DebuggerStep;
                        _runner.Dispose();
                        _runner = null;
                    }

                    if (_webRenderer != null)
                    {
                        _webRenderer.Dispose();
                        _webRenderer = null;
                    }

                    Main = null;

                }
            }
            catch (Exception)
            { }

        }

        /// <summary>
        /// The page's own resources are released before the designer components and the base
        /// control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            PageDispose(disposing);
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Component Designer generated code

        /// <summary> 
        /// Required method for Designer support - do not modify 
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.panelPlayer = new System.Windows.Forms.Panel();
            this.panelPlayerHeader = new System.Windows.Forms.Panel();
            this.btnProfile = new System.Windows.Forms.Button();
            this.btnReload = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.lblConfigProcess = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.saveFileDialog1 = new System.Windows.Forms.SaveFileDialog();
            this.panelPlayerHeader.SuspendLayout();
            this.SuspendLayout();
            // 
            // panelPlayer
            // 
            this.panelPlayer.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panelPlayer.Dock = System.Windows.Forms.DockStyle.Fill;
            this.panelPlayer.Location = new System.Drawing.Point(0, 27);
            this.panelPlayer.Margin = new System.Windows.Forms.Padding(0);
            this.panelPlayer.Name = "panelPlayer";
            this.panelPlayer.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.panelPlayer.Size = new System.Drawing.Size(423, 537);
            this.panelPlayer.TabIndex = 94;
            // 
            // panelPlayerHeader
            // 
            this.panelPlayerHeader.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(225)))), ((int)(((byte)(225)))), ((int)(((byte)(225)))));
            this.panelPlayerHeader.Controls.Add(this.btnProfile);
            this.panelPlayerHeader.Controls.Add(this.btnReload);
            this.panelPlayerHeader.Controls.Add(this.btnHelp);
            this.panelPlayerHeader.Controls.Add(this.lblConfigProcess);
            this.panelPlayerHeader.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelPlayerHeader.Location = new System.Drawing.Point(0, 0);
            this.panelPlayerHeader.Margin = new System.Windows.Forms.Padding(0);
            this.panelPlayerHeader.Name = "panelPlayerHeader";
            this.panelPlayerHeader.Padding = new System.Windows.Forms.Padding(3, 0, 3, 0);
            this.panelPlayerHeader.Size = new System.Drawing.Size(423, 27);
            this.panelPlayerHeader.TabIndex = 93;
            // 
            // btnProfile
            // 
            this.btnProfile.BackColor = System.Drawing.Color.Transparent;
            this.btnProfile.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnProfile.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnProfile.FlatAppearance.BorderSize = 0;
            this.btnProfile.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnProfile.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.InOutDat;
            this.btnProfile.Location = new System.Drawing.Point(339, 0);
            this.btnProfile.Margin = new System.Windows.Forms.Padding(0);
            this.btnProfile.Name = "btnProfile";
            this.btnProfile.Size = new System.Drawing.Size(27, 27);
            this.btnProfile.TabIndex = 92;
            this.toolTip1.SetToolTip(this.btnProfile, "Load all input values from file\r\nUse SHIFT to save current values to file");
            this.btnProfile.UseVisualStyleBackColor = false;
            this.btnProfile.Click += new System.EventHandler(this.btnProfile_Click);
            // 
            // btnReload
            // 
            this.btnReload.BackColor = System.Drawing.Color.Transparent;
            this.btnReload.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnReload.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnReload.FlatAppearance.BorderSize = 0;
            this.btnReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnReload.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RePlay_16;
            this.btnReload.Location = new System.Drawing.Point(366, 0);
            this.btnReload.Margin = new System.Windows.Forms.Padding(0);
            this.btnReload.Name = "btnReload";
            this.btnReload.Size = new System.Drawing.Size(27, 27);
            this.btnReload.TabIndex = 89;
            this.toolTip1.SetToolTip(this.btnReload, "Reload Input Page\r\nUse CTRL for VariableWatcher, SHIFT for oading in a separate " +
        "browser for Debug");
            this.btnReload.UseVisualStyleBackColor = false;
            this.btnReload.Click += new System.EventHandler(this.btnReload_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnHelp.FlatAppearance.BorderSize = 0;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(393, 0);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(27, 27);
            this.btnHelp.TabIndex = 91;
            this.toolTip1.SetToolTip(this.btnHelp, "Help");
            this.btnHelp.UseVisualStyleBackColor = false;
            this.btnHelp.Click += new System.EventHandler(this.btnLeft_Click);
            // 
            // lblConfigProcess
            // 
            this.lblConfigProcess.BackColor = System.Drawing.Color.Transparent;
            this.lblConfigProcess.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblConfigProcess.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblConfigProcess.ForeColor = System.Drawing.Color.Black;
            this.lblConfigProcess.Location = new System.Drawing.Point(3, 0);
            this.lblConfigProcess.Margin = new System.Windows.Forms.Padding(4, 0, 4, 0);
            this.lblConfigProcess.Name = "lblConfigProcess";
            this.lblConfigProcess.Size = new System.Drawing.Size(417, 27);
            this.lblConfigProcess.TabIndex = 89;
            this.lblConfigProcess.Text = "Execute Configuration Process";
            this.lblConfigProcess.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // ucPagePlayer
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.AutoValidate = System.Windows.Forms.AutoValidate.EnablePreventFocusChange;
            this.Controls.Add(this.panelPlayer);
            this.Controls.Add(this.panelPlayerHeader);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "ucPagePlayer";
            this.Size = new System.Drawing.Size(423, 564);
            this.panelPlayerHeader.ResumeLayout(false);
            this.ResumeLayout(false);

        }
        /// <summary>
        /// Set by CTRL+Reload on the UI thread; read and cleared by the last render continuation,
        /// which runs on a task thread.
        /// </summary>
        private Boolean _VarWatcherShowArmed;

        #endregion

    }
}
