/*
 * Hosts a WebView2 input form as a wizard page. Entering the page copies the web player template
 * into a target folder, navigates to player.htm, and builds the form on a background task from the
 * compiled data model and cached values. Browser Change events rerun the compiler's initial,
 * implied and visibility passes, up to 10 rounds, then validation. Submit revalidates, caches
 * values in Main.Compiler.LastCommittedValues and starts a fresh ExpressRunner. Header buttons
 * reload the page or load and save .dat value profiles, and a Solid Edge mouse picker fills fields
 * through SetFieldValue, which re-enters the change path. OnInit must run first, since it creates
 * the browser and resolves both paths.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using System.Data;
using System.Drawing;
using System.Text;
using System.Windows.Forms;
using System.Threading.Tasks;
using System.Threading;

using SolidEdgeConstants;

using GardeFen.Managers;

using GardeFen.VisualBasic.Utility;

using GardeFen.DesignConfigAddin.Managers;
using GardeFen.DesignConfigAddin.Web;
using GardeFen.DesignConfigAddin.Engine;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    public partial class ucPagePlayer : UserControl, IWizardPage<MyEdgeBarControl>
    {
        /// <summary>
        /// The English defaults are set before InitializeComponent. Translate, called from OnInit
        /// and OnTranslatePage, replaces each one with a LanguageManager lookup that falls back to
        /// the current text.
        /// </summary>
        public ucPagePlayer()
        {
            // Both start empty. AddBrowser creates the WebView2, and GetRunner creates a new
            // runner on each submit.
            _browser = null;
            _runner = null;

            lng_pageDesc = "Execute the configuration process after gathering data on the custom user interface.";
            lng_config_rule_errors = "Configuration rule errors:";
            lng_config_compiler_error = "Configuration compiler error:";
            lng_config_val_error = "Configuration values error:";
            // The {0} placeholder receives the file name through String.Format in
            // CopyWebPlayerToTargetTempFolder.
            lng_cant_write_css = "Cannot overwrite custom css file:{0}";
            lng_cant_write_img = "Cannot overwrite custom image file:{0}";

            lng_header_player = "Execute configuration process";
            lng_header_report = "Configuration rules report";
            // The button caption and tooltip are handed to SetupHtmlForm when the rendered form is
            // installed in the browser. SHIFT itself is read in _webBrowser_Submit.
            lng_web_btn_config = "Start Configuration";
            lng_web_tip_config = "Use [SHIFT+Click] to run in Debug mode";

            // Holds the objects picked in the current picker session. EndPicker clears it, so
            // every new session starts from zero picks.
            PickedObjects = new List<object>();

            InitializeComponent();
        }

        private void Translate()
        {
            // Each LNG call passes a key and the current value as fallback, so a missing
            // translation keeps the constructor default.
            lng_pageDesc = LanguageManager.LNG("ucPagePlayer_desc", lng_pageDesc);
            lng_config_rule_errors = LanguageManager.LNG("ucPagePlayer_config_rule_errors", lng_config_rule_errors);
            lng_config_compiler_error = LanguageManager.LNG("ucPagePlayer_config_compiler_error", lng_config_compiler_error);
            lng_config_val_error = LanguageManager.LNG("ucPagePlayer_config_val_error", lng_config_val_error);
            lng_cant_write_css = LanguageManager.LNG("ucPagePlayer_cant_write_css", lng_cant_write_css);
            lng_cant_write_img = LanguageManager.LNG("ucPagePlayer_cant_write_img", lng_cant_write_img);

            lng_header_player = LanguageManager.LNG("ucPagePlayer_lblConfigProcess", lng_header_player);
            lng_header_report = LanguageManager.LNG("ucPagePlayer_lblConfigReport", lng_header_report);
            // Only the player header is written here. InitializeWebPage switches the label to the
            // report header when it shows compiler or rule errors.
            lblConfigProcess.Text = lng_header_player;

            lng_web_btn_config = LanguageManager.LNG("web_configuration", lng_web_btn_config);
            lng_web_tip_config = LanguageManager.LNG("web_debug_hint", lng_web_tip_config);

            // These tooltips replace the designer ones and describe the modifier keys that
            // btnReload_Click and btnProfile_Click test.
            toolTip1.SetToolTip(btnReload, LanguageManager.LNG("ucPagePlayer_tip_reload", "Reload Input Page\nUse CTRL to open VarWatcher"));
            toolTip1.SetToolTip(btnProfile, LanguageManager.LNG("ucPagePlayer_tip_profile", "Import input values from file\nUse SHIFT to export current values"));
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
        }

        //---------------  AddIn callbacks

        public void OnInit(MyEdgeBarControl edgeBarControl)
        {
            try
            {
                // Main must be assigned before ApplyTheme, which reads Main.Settings. The browser
                // and both paths must exist before OnEnterPage calls InitializeWebPage.
                Main = edgeBarControl;
                Translate();
                ApplyTheme();
                UIUtil.MakeToolTipOwnerDraw(toolTip1);

                AddBrowser();

                // The template path is the copy source. The target path is where player.htm,
                // themes and custom resources are written, and where GetWebPage looks for
                // player.htm.
                _webTemplatePath = PathUtil.GetWebTemplatePath();
                _webTargetPath = PathUtil.GetWebTargetPath();
            }
            catch (Exception ex)
            {
                // A failure here is reported but not rethrown, so any step after the failing one
                // stays unset.
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        public void OnEnterPage(string options)
        {
            // The unit settings are pushed into static fields before the page is built. HTML
            // formatting and the measurement conversion in SetMeasure then both use the current
            // length and angle units.
            HtmlInputManager.lUnitDef = Main.Settings.UOMLength;
            HtmlInputManager.aUnitDef = Main.Settings.UOMAngle;

            SolidEdgeActions.lUnitDef = Main.Settings.UOMLength;
            SolidEdgeActions.aUnitDef = Main.Settings.UOMAngle;

            // The options string selects between the normal form and the report pages inside
            // InitializeWebPage.
            InitializeWebPage(options);
        }

        public void OnLeavePage()
        {
        }

        public void OnPageEnable(bool enable)
        {
        }

        public void OnReloadPage()
        {
            ApplyTheme();
            // Checker errors are reset and the data model is rebuilt before the page, so the new
            // page is built from the updated model.
            Main.ResetCheckerErrors();

            string message;
            Main.UpdateDataModel(out message);
            // Empty options take the normal player path in InitializeWebPage.
            InitializeWebPage("");
            // The update message, if any, is posted to the Solid Edge status bar only after the
            // rebuild has been started.
            if (!String.IsNullOrEmpty(message)) Main.SetSolidEdgeStatusBarMessage(message, 5);
        }

        public void OnClearPage()
        {
        }

        public void OnLockPage(bool value)
        {
            // Locking disables all three header buttons. Unlocking hands control to UpdateUI,
            // which re-enables them according to the browser's page state.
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

        public void OnThemeChange()
        {
            ApplyTheme();
            // OnReloadPage applies the theme again and rebuilds the page. The rebuild recopies
            // theme.css, and dark mode then overwrites it with theme_dark.css, so the web page
            // follows the new theme too.
            OnReloadPage();
        }

        public void OnBeforeSave()
        {
        }

        public void OnSearchNext(string text)
        {
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2005");
        }

        public void OnLicenseChange()
        {
        }

        public void OnPageInfo(ref PageInfo info)
        {
            // Save and search are reported as unavailable, which is why OnBeforeSave and
            // OnSearchNext are empty. Reload, translate, help and notifications are offered.
            info.CanActivate = true;
            info.CanSave = false;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.CanNotify = true;
            info.PageDesc = lng_pageDesc;
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {
            #region switch
            // Event names compare case-insensitively. Only SELECTSETCHANGE is handled, and any
            // other event passes through with no effect.
            switch (eventName.ToUpperInvariant())
            {

                case "SELECTSETCHANGE":

                    DocEvents_SelectSetChanged(eventArg);

                    break;
            }
            #endregion
        }

        //---------------

        private void ApplyTheme()
        {
            // Header colours come from shared constants so this page matches the other wizard
            // headers.
            panelPlayerHeader.BackColor = Const.Header_Background_Color;
            lblConfigProcess.ForeColor = Const.Header_Foreground_Color;

            // Each header icon is adjusted according to the dark-theme flag using the shared
            // brighten factor.
            UIUtil.AdjustImageByTheme(btnProfile, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
            UIUtil.AdjustImageByTheme(btnReload, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
            UIUtil.AdjustImageByTheme(btnHelp, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
        }

        public void UpdateUI()
        {
            // Reload and Help start enabled on every call. The page state then decides the rest:
            // Player and Completed allow profiles, and Runner disables Profile and Reload while a
            // configuration is executing.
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
                    // Any other state leaves Profile disabled, since SaveInputProfile and
                    // LoadInputProfile accept only Player or Completed.
                    btnProfile.Enabled = false;
                    break;
            }
        }


        //-----------   Button Actions

        private void btnLeft_Click(object sender, EventArgs e)
        {
            // try move to offending Rule/Model/Action in labels table
            if (!String.IsNullOrEmpty(Main.LastOffendingPage))
            {
                // When an error has recorded an offending page, this button acts as Back. It moves
                // there once and clears the marker, so the next click falls through to help.
                // SetupLeftButton swaps the icon to match.
                Main.MoveToPage(Main.LastOffendingPage);
                Main.LastOffendingPage = "";
            }
            else
            {
                OnHelp();
            }
        }

        private void btnReload_Click(object sender, EventArgs e)
        {
            // SHIFT is tested first. It saves the current page to player_debug.htm and skips the
            // reload.
            if (WinUtility.IsShiftPressed())
            {
                // for DEBUG: load file in system browser
                SpawnDebugBrowser();
                return;
            }

            if (WinUtility.IsCtrlPressed())
            {
                // CTRL only arms a flag, and the reload below still runs. The VarWatcher is shown
                // in the final continuation of the next render, then the flag is cleared.
                _VarWatcherShowArmed = true;
            }

            if (WinUtility.IsCtrlAltShiftPressed())
            {
                // Opens the developer tool window when the proxy is the WebView2 one, and returns
                // without reloading.
                SpawnDebugToolbox();
                return;
            }

            // A plain click, or CTRL, rebuilds the data model and the page.
            OnReloadPage();
        }

        private void SetupLeftButton(bool backMode)
        {
            // Back mode shows an undo icon, a hand cursor and the Back tooltip on btnHelp.
            // Otherwise the help icon, help cursor and Help tooltip are restored.
            if (backMode)
            {
                btnHelp.Image = Properties.Resources.Undo_16;
                btnHelp.Cursor = Cursors.Hand;
                toolTip1.SetToolTip(btnHelp, CommonStrings.Back);
            }
            else
            {
                btnHelp.Image = Properties.Resources.about;
                btnHelp.Cursor = Cursors.Help;
                toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            }

            // The image was just replaced with an unadjusted resource, so in the dark theme it
            // must be brightened again here.
            if (Main.Settings.IsDarkTheme)
            {
                btnHelp.Image = UIUtil.AdjustBrightness(btnHelp.Image, Const.Icon_Brighten_Factor_DarkTheme);
            }
        }

        //========  EVENT/CALLBACKS   ==========================================

        //----------------  Browser --------------------------------

        private void AddBrowser()
        {
            try
            {
                // Layout is suspended while the old browser is removed and the new one is docked.
                // ResumeLayout sits in finally, so it runs even when creating WebView2 throws.
                panelPlayer.SuspendLayout();

                if (_webBrowser != null)
                {
                    // The handlers are detached from any earlier proxy first. A second AddBrowser
                    // call would otherwise leave the old proxy raising events into this page.
                    _webBrowser.Submit -= _webBrowser_Submit;
                    _webBrowser.Change -= _webBrowser_Change;
                    _webBrowser.Button -= _webBrowser_Button;
                    _webBrowser.Resource -= _webBrowser_Resource;
                }

                // remove any pending browser here. just in case
                foreach (Control cl in panelPlayer.Controls)
                {
                    if (cl is Microsoft.Web.WebView2.WinForms.WebView2 || cl is WebBrowser)
                        panelPlayer.Controls.Remove(cl);
                }


                _browser = new Microsoft.Web.WebView2.WinForms.WebView2();
                // The proxy wraps the WebView2 control, and the rest of the page talks only to the
                // proxy. _browser is kept for docking, key events and disposal.
                _webBrowser = new WebBrowserProxyEdge((Microsoft.Web.WebView2.WinForms.WebView2)_browser);

                panelPlayer.Controls.Add(_browser);
                _browser.Dock = System.Windows.Forms.DockStyle.Fill;

                // Escape pressed inside the browser ends an active pick.
                _browser.KeyDown += Browser_KeyDown;

                // These four events bring form submit, field change, button and resource requests
                // back into this page. PageDispose detaches the same four.
                _webBrowser.Submit += _webBrowser_Submit;
                _webBrowser.Change += _webBrowser_Change;
                _webBrowser.Button += _webBrowser_Button;
                _webBrowser.Resource += _webBrowser_Resource;
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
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

        private ExpressRunner GetRunner()
        {
            // Every call tears down the previous runner and its debugger handlers. Each submit
            // therefore runs on a new ExpressRunner with its own fresh LogManager.
            if (_runner != null)
            {
                _runner.DebuggerAttach -= _runner_DebuggerAttach;
                _runner.DebuggerStep -= _runner_DebuggerStep;
                _runner.Dispose();
                _runner = null;
            }
            LogManager log = new LogManager();
            _runner = new ExpressRunner(Main, log, _webBrowser);
            _runner.DebuggerAttach += _runner_DebuggerAttach;
            _runner.DebuggerStep += _runner_DebuggerStep;
            return _runner;
        }

        //----------------  SUBMIT --------------------------------

        private void _runner_DebuggerStep(object sender, DebuggerStepEventArgs e)
        {
            // Forwards each debugger step's action link id to the models page as a DEBUGGER_STEP
            // signal.
            Main.SignalToModelsPage("DEBUGGER_STEP", e.ActionLinkId);
        }

        private void _runner_DebuggerAttach(object sender, DebuggerStepEventArgs e)
        {
            // The runner is paused before the page switch, so the models page enters DEBUG_MODE
            // with execution already stopped.
            _runner.SetCommand(ExpressRunner.E_RUNNER_COMMAND.PAUSE);
            Main.SwitchToModelsPage("DEBUG_MODE");
        }

        private void _webBrowser_Submit(object sender, WebBrowserSubmitEventArgs e)
        {
            // The submit path ends any pick, commits the form values, revalidates, caches
            // non-trivial values and starts the runner. A compiler failure shows its result and
            // stops. A validation change returns early, so the user fixes the fields and submits
            // again.
            CompilerResult result = CompilerResult.Ok();

            // Closing a pending pick first clears its highlights, status text and cross cursor
            // before the run starts.
            if (_picker != null) EndPicker();

            // re-validate to prevent "some kind of hack input"
            bool NeedRecalc;
            Hashtable inputValues;

            // Pushes the page's form state into the compiler. It returns the evaluated values in
            // inputValues and reports whether the validation display needs a refresh.
            result = Main.Compiler.SetCommittedInputValues(e.FormState, out inputValues, out NeedRecalc);
            if (result.Failed)
            {
                UIUtil.ShowCompilerResult(Main, result);
                return;
            }

            if (NeedRecalc)
            {
                // UpdateFieldsValidation returns true when the field validation shown on the page
                // changed. In that case the submit is dropped.
                bool changed = _webBrowser.UpdateFieldsValidation();
                if (changed) return; // start again, we have new validation issues to resolve
            }

            // Full validation runs on the same form state. Its NeedRecalc output is not read,
            // because the refresh below decides whether to continue.
            result = Main.Compiler.PerformValidation(e.FormState, out NeedRecalc);
            if (result.Failed)
            {
                UIUtil.ShowCompilerResult(Main, result);
                return;
            }

            // The validation display is refreshed unconditionally. A true result means new
            // problems are now shown, and the submit stops.
            bool MustRecalc = _webBrowser.UpdateFieldsValidation();
            if (MustRecalc) return; // start again, we have new validation issues to resolve

            // ------  Committed User Input Data, if no validation error  -----------

            Main.Compiler.LastCommittedValues = new Dictionary<string, string>();

            #region foreach
            // Only values that are non-null, non-empty and not "0" are cached. READONLY and
            // NOCACHE fields are skipped, while keys with no matching field are kept. Example:
            // {A="12", B="0", C=null} caches only A.
            foreach (string key in inputValues.Keys)
            {
                object ov = inputValues[key];
                if (ov == null) continue;

                string value = ov.ToString();
                if (String.IsNullOrEmpty(value)) continue;

                if (value == "0") continue;

                InputField inp = Main.Data.GetFieldByName(key);
                if (inp != null)
                {
                    if (TagsUtil.IsTagInString(inp.Options, "READONLY")) continue;
                    if (TagsUtil.IsTagInString(inp.Options, "NOCACHE")) continue;
                }

                Main.Compiler.LastCommittedValues.Add(key, value);
            }
            #endregion

            try
            {
                // SHIFT held at the moment of submit runs the configuration in debug mode.
                ExpressRunner runner = GetRunner();
                bool debug = WinUtility.IsShiftPressed();

                // The button change is marshalled to the UI thread when this event arrives on
                // another thread.
                SystemUtil.InvokeIfRequired(this, delegate ()
                {
                    DisableHeaderButtons();
                });

                runner.GoConfigure(debug, false);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// This is a cheap pre-check. When the data model has no visibility, validation,
        /// implied-value or dynamic-image fields, nothing is recomputed. If the check itself
        /// throws, the full compute runs anyway.
        /// </summary>
        private void _webBrowser_Change(object sender, WebBrowserChangeEventArgs e)
        {
            // quick check before spawning task

            try
            {
                var vis = Main.Data.FieldsWithVisibilityExp(true);
                var val = Main.Data.FieldsWithValidationExp();
                var imp = Main.Data.FieldsWithImpliedValueExp();
                var dyn = Main.Data.FieldsWithDynImageTag();

                if (vis.Count == 0 && val.Count == 0 && imp.Count == 0 && dyn.Count == 0) return;

            }
            catch (Exception)
            {
                // quick check may not work.. in case, proceed with compute
            }

            // proceed with compute
            OnWebBrowserChange(e);
        }

        /// <summary>
        /// Recomputes dependent fields after one field changes. The hourglass stays on for the
        /// whole run. The finally block turns it off and refreshes an active VarWatcher, even when
        /// a step fails or returns early.
        /// </summary>
        private void OnWebBrowserChange(WebBrowserChangeEventArgs e)
        {
            try
            {
                _webBrowser.SetHourglass(true);

                var formState = _webBrowser.FormState();

                CompilerResult result;
                Hashtable inputValues;
                bool NeedRecalc;

                // A commit failure ends the update silently, unlike submit, which shows the
                // compiler result.
                result = Main.Compiler.SetCommittedInputValues(formState, out inputValues, out NeedRecalc);
                if (result.Failed) return;

                // If committing changed validation, only the validation display is refreshed. The
                // initial, implied and visibility passes are skipped for this change.
                if (NeedRecalc)
                {
                    _webBrowser.UpdateFieldsValidation();
                    _webBrowser.DoIdle();
                    return;
                }

                bool NeedRecalcInit;
                // UpdateIteration repeats while any pass asks for another round, with a cap of 10
                // rounds. Example: rounds 1 and 2 ask again and round 3 does not, so the loop
                // stops after 3 with Recalcs at 7. Passes that never settle stop after 10 rounds
                // with Recalcs at 0.
                int Recalcs = 10;
                do
                {
                    result = UpdateIteration(formState, e.FieldName, out NeedRecalcInit);
                    if (result.Failed) return;

                    Recalcs--;
                    if (NeedRecalcInit == false) break;
                    if (Recalcs == 0) break;
                }
                while (true);

                // Values and visibility are pushed to the page once, after the loop settles, not
                // after every round.
                _webBrowser.UpdateFieldsValueAndVisibility();
                _webBrowser.DoIdle();

                // Validation runs last, on the settled values.
                result = Main.Compiler.PerformValidation(formState, out NeedRecalc);
                if (result.Failed) return;

                // A true result means validation changed. The new messages are already on the
                // page, so the method just ends.
                bool MustRecalc = _webBrowser.UpdateFieldsValidation();
                if (MustRecalc) return; // start again, we have new validation issues to resolve                
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            finally
            {
                _webBrowser.SetHourglass(false);

                if (Main.Compiler.IsVarWatcherActive())
                {
                    Main.Compiler.UpdateVarWatcher();
                }
            }
        }

        /// <summary>
        /// Returns one "name=value" line per field in the browser's current form state, for example
        /// "Width=120". The name is the field's Name property.
        /// </summary>
        public List<string> FormState
        {
            get
            {
                var formState = _webBrowser.FormState();
                var lines = new List<string>();
                foreach (WebFormFieldState fs in formState.Values)
                {
                    lines.Add(fs.field.Name + "=" + fs.CurrentValue);
                }
                return lines;
            }
        }

        /// <summary>
        /// Runs one compute round over formState: initial values, then implied values, then
        /// visibility flags, each relative to ChangedField where applicable. NeedRecalc is the OR
        /// of the three passes' flags. The first failing pass returns its result, and the later
        /// passes are skipped.
        /// </summary>
        private CompilerResult UpdateIteration(Dictionary<string, WebFormFieldState> formState, string ChangedField, out bool NeedRecalc)
        {
            NeedRecalc = false;
            CompilerResult result = CompilerResult.Ok();

            bool NeedRecalcInit = false;
            result = Main.Compiler.ComputeInitialValues(formState, ChangedField, out NeedRecalcInit);
            if (result.Failed) return result;
            if (NeedRecalcInit) NeedRecalc = true;

            // ComputeImpliedValue for unchanged fields
            // blanks are allowed to be READONLY and proper ImpliedValues

            bool NeedRecalcImply = false;
            result = Main.Compiler.ComputeImpliedValues(formState, ChangedField, out NeedRecalcImply);
            if (result.Failed) return result;
            if (NeedRecalcImply) NeedRecalc = true;

            bool NeedRecalcVisi = false;
            result = Main.Compiler.ComputeVisibilityFlags(formState, out NeedRecalcVisi);
            if (result.Failed) return result;
            if (NeedRecalcVisi) NeedRecalc = true;

            return result;
        }

        private void _webBrowser_Button(object sender, WebBrowserButtonEventArgs e)
        {
            try
            {
                // Button ids are prefixed strings. INP:, MDL:, ACT: and RUL: move to the inputs,
                // models or rules page and pass the whole id along. BTN:cmd:field starts a picker.
                // An id with none of these prefixes is ignored.
                if (e.Button.StartsWith("INP:"))
                {
                    Main.MoveToPage("PAGE_INPUTS", e.Button);
                    return;
                }

                if (e.Button.StartsWith("MDL:"))
                {
                    Main.MoveToPage("PAGE_MODELS", e.Button);
                    return;
                }

                if (e.Button.StartsWith("ACT:"))
                {
                    Main.MoveToPage("PAGE_MODELS", e.Button);
                    return;
                }

                if (e.Button.StartsWith("RUL:"))
                {
                    Main.MoveToPage("PAGE_RULES", e.Button);
                    return;
                }

                if (e.Button.StartsWith("BTN:"))
                {
                    // Example: "BTN:MEASURE_ANG:Angle1" gives cmd MEASURE_ANG and field Angle1.
                    // Only the text between the second and third colon becomes the field name.
                    string barg = e.Button.Substring(4);
                    // A BTN id without a second colon has no field name and is dropped silently.
                    if (!barg.Contains(":")) return;
                    string cmd = barg.Split(':')[0];
                    string fieldName = barg.Split(':')[1];

                    switch (cmd.ToUpperInvariant())
                    {
                        case "MEASURE_DIM":
                            DoMeasurePicker(fieldName, false);
                            break;
                        case "MEASURE_ANG":
                            DoMeasurePicker(fieldName, true);
                            break;
                        case "MODEL_PICK":
                            DoModelPicker(fieldName, false);
                            break;
                        case "MODEL_PICK_MULTI":
                            DoModelPicker(fieldName, true);
                            break;
                        default:
                            // An unrecognised command is reported, and no picker is started.
                            UIUtil.ShowWarningDialog(Main, "Unknown button action: " + cmd);
                            break;
                    }

                    return;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void _webBrowser_Resource(object sender, WebBrowserResourceEventArgs e)
        {
            // images
            if (e.Resource.StartsWith("{F:"))
            {
                // {F:...} references are resolved from the data model's resource files into an
                // inline base64 data URI, for example "data:image/png;base64, ..." for a png
                // resource. If there is no match, or another prefix is used, OutputData is left as
                // it was.
                FileResourceItem f = Main.Data.FindResourceFile(e.Resource);
                if (f != null)
                {
                    e.OutputData = "data:image/" + f.FileExtension() + ";base64, " + f.Content;
                }
                return;
            }

        }
        //==================================================================================

        private void DocEvents_SelectSetChanged(object SelectSet)
        {
            // Nothing happens without a selection set or while a configuration is running.
            if (SelectSet == null) return;
            if (Main.IsConfigRunning) return;

            // The page is rebuilt only when some input's initial or implied expression contains
            // GetSelectedCount(). For any other model, selection changes leave the form untouched.
            bool hit = Main.Data.Inputs.Any(inp => inp.InitialValue.Contains("GetSelectedCount()") || inp.ImpliedValue.Contains("GetSelectedCount()"));
            if (hit)
            {
                InitializeWebPage("");
            }
        }


        //---BUILD THE WEBPAGE     -----------------------------------------

        private void InitializeWebPage(string options)
        {
            try
            {
                // A disposed control cannot be invoked on, so the request is dropped.
                if (this.IsDisposed) return;

                // Re-enters itself on the UI thread. All browser calls below then run on that
                // thread.
                if (this.InvokeRequired)
                {
                    SystemUtil.InvokeIfRequired(this, delegate () { InitializeWebPage(options); });
                    return;
                }


                if (!_webBrowser.IsBrowserInitialized())
                {
                    // The browser may not be ready yet. The whole build is retried every 500 ms
                    // until IsBrowserInitialized is true, with no retry limit.
                    Task.Delay(500).ContinueWith(o =>
                    {
                        System.Windows.Forms.Application.DoEvents();
                        InitializeWebPage(options);
                    });

                    return;
                }

                _webBrowser.DoIdle(); _webBrowser.DoIdle(); _webBrowser.DoIdle(); _webBrowser.DoIdle(); _webBrowser.DoIdle();

                // SHOW_RUNNER_RESULT keeps the page the runner produced, so nothing is rebuilt.
                if (options == "SHOW_RUNNER_RESULT") return;

                // A render task still in flight blocks a new one. _webRenderer is assigned on this
                // same thread below, so two renders never start together.
                if (_webRenderer != null && !_webRenderer.IsCompleted) return;

                // While a configuration runs, the page shown by the runner is left in place.
                if (Main.IsConfigRunning) return;

                // Prepares the browser page before the template files are refreshed.
                _webBrowser.InitializeWebPage();

                // we've got the webpage juicy and ready.. finally!
                CopyWebPlayerToTargetTempFolder(true);

                // A recorded offending page turns the left header button into Back mode. Otherwise
                // it stays Help.
                if (!String.IsNullOrEmpty(Main.LastOffendingPage))
                {
                    // try move back to offending page
                    SetupLeftButton(true);
                }
                else
                {
                    SetupLeftButton(false);
                }

                // The two report options show error HTML instead of the form and switch the header
                // to the report title. The template copy above has already run.
                if (options == "SHOW_COMPILER_RESULT")
                {
                    lblConfigProcess.Text = lng_header_report;
                    // Renders the last compiler result as the error page, under the rule-errors
                    // heading.
                    string html = HtmlInputManager.CreateHtmlCompilerErrors(Main.LastCompilerResult, lng_config_rule_errors);
                    _webBrowser.EmitWebPageHtml(html, _webTargetPath);
                    return;
                }

                if (options == "SHOW_RULE_ERROR")
                {
                    lblConfigProcess.Text = lng_header_report;
                    // Renders the last rule-loading error the same way.
                    string html = HtmlInputManager.CreateHtmlCompilerErrors(Main.LastRuleLoadingError, lng_config_rule_errors);
                    _webBrowser.EmitWebPageHtml(html, _webTargetPath);
                    return;
                }

                lblConfigProcess.Text = lng_header_player;
                // The VarWatcher is hidden before a normal rebuild. It is shown again only if
                // CTRL+Reload armed it.
                Main.Compiler.HideVarWatcher();

                string playerPage = Path.Combine(_webTargetPath, "player.htm");
                // player.htm must exist in the target folder after the copy. Otherwise an error
                // page naming the expected path is shown instead of the form.
                if (!File.Exists(playerPage))
                {
                    string html1 = HtmlInputManager.CreateMissingPlayerFileError(playerPage);
                    _webBrowser.EmitWebPageHtml(html1, _webTargetPath);
                    return;
                }

                // Optimization: load the file, then parse it, to render the controls
                _webBrowser.NavigateToFile(playerPage);

                // The buttons are enabled as soon as navigation starts, before the form has
                // rendered.
                btnReload.Enabled = true;
                btnProfile.Enabled = true;

                #region start new task  (await not supported by .NET 4.0, so a convoluted way using callbacks is needed)

                // Applied to the finished render. A failure shows the error page and, when there
                // is one, an exception dialog. Success hands the generated controls and form state
                // to the browser, with the localised button caption and tooltip.
                Action<WebPageRenderer> DoRender = delegate (WebPageRenderer x)
                {
                    if (!x.IsOk)
                    {
                        if (x.HtmlErrorPage != null) _webBrowser.EmitWebPageHtml(x.HtmlErrorPage, _webTargetPath);

                        if (x.Exception != null)
                        {
                            UIUtil.ShowExceptionDialog(this, x.Exception);
                        }
                    }
                    else
                    {
                        _webBrowser.SetupHtmlForm(x.HtmlControls, x.FormState, lng_web_btn_config, lng_web_tip_config);
                    }
                };


                // GetWebPage runs on a task, and IsWebPageRendering is raised before it starts.
                // The first continuation waits up to 25 × 200 ms = 5 seconds for navigation, then
                // renders even if navigation is unfinished. The second continuation shows an armed
                // VarWatcher and lowers the flag.
                _webRenderer = Task.Factory.StartNew(() =>
                {
                    Main.IsWebPageRendering = true;
                    var x = GetWebPage();
                    return x;
                })
                .ContinueWith(x =>
                {
                    // ensure navigation is completed!
                    int LoopMax = 25;
                    // This loop blocks the continuation's thread, not the caller.
                    // InitializeWebPage returns right after scheduling the chain.
                    while (!_webBrowser.IsNavigationCompleted() && LoopMax > 0)
                    {
                        Thread.Sleep(200);
                        LoopMax--;
                    }

                    // GetWebPage catches exceptions inside its body and reports them through
                    // HtmlErrorPage and Exception, so Result normally carries errors rather than
                    // throwing them.
                    DoRender(x.Result);
                })
                .ContinueWith(x =>
                {
                    // The flag armed by CTRL+Reload is used once here, after the form has been set
                    // up.
                    if (_VarWatcherShowArmed)
                    {
                        Main.Compiler.ShowVarWatcher(Main.Window);
                        _VarWatcherShowArmed = false;
                    }

                    _webBrowser.DoIdle();
                    Main.IsWebPageRendering = false;
                });

                // A separate completion callback also lowers IsWebPageRendering, so the flag is
                // reset even if the last continuation throws before reaching its own reset.
                _webRenderer.ConfigureAwait(true).GetAwaiter().OnCompleted(() =>
                {
                    Main.IsWebPageRendering = false;
                });

                #endregion 

            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private partial class WebPageRenderer
        {
            /// <summary>
            /// Carries the result of one render. GetWebPage sets IsOk, HtmlControls and FormState
            /// on success, or HtmlErrorPage and possibly Exception on failure. DoRender reads these
            /// fields.
            /// </summary>
            public WebPageRenderer() { }
        }

        private WebPageRenderer GetWebPage()
        {
            // Builds the form off the UI thread. The steps run in order: check player.htm,
            // compile, compute initial values as strings, overlay cached values, create one field
            // state per input, run the initial and implied passes, commit, compute visibility, and
            // generate the HTML. Each failing step returns with an error page and IsOk left false.
            WebPageRenderer result = new WebPageRenderer();

            try
            {
                CompilerResult resp = null;

                string playerFile = Path.Combine(_webTargetPath, "player.htm");
                if (!File.Exists(playerFile))
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateMissingPlayerFileError(playerFile);
                    return result;
                }
                result.PlayerFile = playerFile;

                // The data model is compiled for input before any value can be computed.
                resp = Main.Compiler.CompileDataModelForInput();
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_compiler_error);
                    return result;
                }

                // first run: we need to compute initial values of fields
                // some initial values could have a dependence on the previous value of the same field

                // profile at start has normal precedence over initial values
                resp = Main.Compiler.ComputeInitialValuesAsString(out Dictionary<string, string> values);
                // Initial values come back as strings keyed by variable name. The cached values
                // below are laid over them.
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_val_error);
                    return result;
                }


                // try to use last committed values

                if (Main.Compiler.LastCommittedValues != null && Main.Compiler.LastCommittedValues.Count > 0)
                {
                    // do a check of the same variable: having some state variable on after another might be confusing

                    string[] varsown = Main.Compiler.LastCommittedValues.Keys.ToArray();
                    // Cached values override computed ones unless the field is NOCACHE or the
                    // cached value is empty. Keys with no matching field are still added. Example:
                    // initial {W=100}, cached {W=150, H=""} gives {W=150}.
                    foreach (string s in varsown)
                    {
                        InputField field = Main.Data.GetFieldByName(s);
                        if (field != null && field.HasOption(Const.Tag_Input_NOCACHE))
                        {
                            continue;
                        }

                        string value = Main.Compiler.LastCommittedValues[s];
                        if (!String.IsNullOrEmpty(value))
                        {
                            if (values.ContainsKey(s))
                            {
                                values[s] = value;
                            }
                            else
                            {
                                values.Add(s, value);
                            }
                        }
                    }
                }

                // Create Form State to enumerate HTML
                result.FormState = new Dictionary<string, WebFormFieldState>();
                #region foreach
                // Field states are added in InputsOrdered order and keyed by VariabilizedName. A
                // field with no merged value starts as "". CurrentValue starts equal to
                // InitialValue, and every field starts visible.
                foreach (InputField inp in Main.Data.InputsOrdered())
                {
                    WebFormFieldState strp = new WebFormFieldState
                    {
                        field = inp,
                        InitialValue = values.ContainsKey(inp.VariabilizedName()) ? values[inp.VariabilizedName()] : "",
                        Visibile = true,
                    };
                    strp.CurrentValue = strp.InitialValue;

                    result.FormState.Add(inp.VariabilizedName(), strp);

                    if (inp.HasValues())
                    {
                        // Every listed value starts visible, keyed by the value's string form.
                        strp.ValueVisibile = inp.Values.ToDictionary(k => k.Value.ToString(), v => true);
                    }

                    // DYNIMAGE fields keep their configured image as the default. An {F:...}
                    // reference is inlined as a data URI, as _webBrowser_Resource does, and any
                    // other image string is kept as written.
                    if (inp.HasOption(Const.Tag_Input_DYNIMAGE))
                    {
                        strp.DynamicImageTag = true;

                        if (!String.IsNullOrEmpty(strp.field.Image))
                        {
                            strp.DynamicImageDefault = strp.field.Image;

                            if (strp.field.Image.StartsWith("{F:"))
                            {
                                FileResourceItem f = Main.Data.FindResourceFile(strp.field.Image);
                                if (f != null)
                                {
                                    strp.DynamicImageDefault = "data:image/" + f.FileExtension() + ";base64, " + f.Content;
                                }
                            }
                        }
                    }
                }
                #endregion

                // Initial Values

                bool NeedRecalc_ic = false;
                // Each pass runs once here with string.Empty as the changed field, over the whole
                // form state just built.
                resp = Main.Compiler.ComputeInitialValues(result.FormState, string.Empty, out NeedRecalc_ic);
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_val_error);
                    return result;
                }

                // Implied Values

                bool NeedRecalc_im = false;
                // Implied values are computed after initial values, so they see the initial
                // results.
                resp = Main.Compiler.ComputeImpliedValues(result.FormState, string.Empty, out NeedRecalc_im);
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_val_error);
                    return result;
                }

                // Update Inputs (eval formulas)

                bool NeedRecalc;
                Hashtable inputValues;

                // Committing evaluates the formulas over the prepared form state. inputValues is
                // not read afterward. NeedRecalc only triggers a validation refresh on the
                // browser.
                resp = Main.Compiler.SetCommittedInputValues(result.FormState, out inputValues, out NeedRecalc);
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_val_error);
                    return result;
                }
                if (NeedRecalc)
                {
                    _webBrowser.UpdateFieldsValidation();
                }

                // Update Visibility (eval IIF)

                bool NeedRecalc_vf = false;
                // Visibility is evaluated last, on the committed values.
                resp = Main.Compiler.ComputeVisibilityFlags(result.FormState, out NeedRecalc_vf);
                if (resp.Failed)
                {
                    result.HtmlErrorPage = HtmlInputManager.CreateHtmlCompilerErrors(resp, lng_config_val_error);
                    return result;
                }

                // --------------  Actions Done  ----------------------------------------------------

                result.HtmlControls = HtmlInputManager.CreateHtmlForm(Main.Data, result.FormState);
                // IsOk is set only after the HTML has been generated, so any earlier return leaves
                // it false.
                result.IsOk = true;

            }
            catch (Exception ex)
            {
                // An exception becomes both an error page and the stored exception, and DoRender
                // shows both.
                result.HtmlErrorPage = HtmlInputManager.CreateHtmlExceptionError("", ex, lng_config_val_error);
                result.Exception = ex;
            }

            return result;
        }

        private void SpawnDebugBrowser()
        {
            // Saves the current page HTML as player_debug.htm in the same target folder as
            // player.htm.
            string playerFile = Path.Combine(_webTargetPath, "player_debug.htm");
            _webBrowser.SaveHtmlPage(playerFile, true);
        }

        private void SpawnDebugToolbox()
        {
            // Developer tools are opened only through the WebView2 proxy. Any other proxy type
            // does nothing.
            if (_webBrowser is WebBrowserProxyEdge)
            {
                ((WebBrowserProxyEdge)_webBrowser).ShowDevToolWindow();
            }
        }

        private void CopyWebPlayerToTargetTempFolder(bool optimize)
        {
            // Prepares the target folder in stages. It copies the template files, switches
            // theme.css to the dark variant, and overwrites player.css, player.png and player.jpg
            // from data-model resources. It then imports .mtl and .xmtl resources into Solid Edge
            // through temp files, which are deleted at the end.
            if (!Directory.Exists(_webTargetPath))
            {
                Directory.CreateDirectory(_webTargetPath);
            }

            #region Copy base

            foreach (string n in Directory.GetFiles(_webTemplatePath))
            {
                string fileTo = Path.Combine(_webTargetPath, Path.GetFileName(n));

                // attemptCopy is true when the target file already exists. It drives both the skip
                // check and the attribute reset below.
                bool attemptCopy = File.Exists(fileTo);

                // With optimize set, an existing target that is newer than its template is
                // skipped. The four theme and player files are always recopied, because later
                // steps here may overwrite them. Example: index.htm older in the template than in
                // the target is skipped, while player.css is copied regardless.
                if (optimize && attemptCopy)
                {
                    DateTime tfrom = File.GetLastWriteTime(n);
                    DateTime tto = File.GetLastWriteTime(fileTo);

                    // don't copy if updating and nothing has changed (we usually copy all files, so we could detect difference)
                    if (tto > tfrom)
                    {
                        switch (Path.GetFileName(n))
                        {
                            case "theme.css":
                            case "player.css":
                            case "player.png":
                            case "player.jpg":
                                break;

                            default:
                                continue;
                        }
                    }
                }

                if (attemptCopy)
                {
                    // Resetting the attributes lets File.Copy overwrite a target that has been
                    // marked read-only.
                    File.SetAttributes(fileTo, FileAttributes.Normal);
                }

                File.Copy(n, fileTo, true);
            }

            // THEME: Switch to dark version

            if (Main.Settings.IsDarkTheme)
            {
                // In the dark theme, the theme.css just copied is replaced by theme_dark.css. If
                // that file is missing, the light theme stays.
                string fileFrom = Path.Combine(_webTargetPath, "theme_dark.css");

                if (File.Exists(fileFrom))
                {
                    string fileTo = Path.Combine(_webTargetPath, "theme.css");
                    File.Copy(fileFrom, fileTo, true);
                }
            }


            // CUSTOM Player: CSS and Images from resources (prevent version collision)

            FileResourceItem file = Main.Data.FindResourceFile("player.css");
            // Custom player resources from the data model override the template files. A failed
            // save shows a warning and the copy continues.
            if (file != null)
            {
                string fileTo = Path.Combine(_webTargetPath, "player.css");
                if (!file.SaveAs(fileTo, true))
                {
                    UIUtil.ShowWarningDialog(this, String.Format(lng_cant_write_css, "player.css"));
                }
            }

            file = Main.Data.FindResourceFile("player.png");
            if (file != null)
            {
                string fileTo = Path.Combine(_webTargetPath, "player.png");
                if (!file.SaveAs(fileTo, true))
                {
                    UIUtil.ShowWarningDialog(this, String.Format(lng_cant_write_img, " player.png"));
                }
            }

            file = Main.Data.FindResourceFile("player.jpg");
            if (file != null)
            {
                string fileTo = Path.Combine(_webTargetPath, "player.jpg");
                if (!file.SaveAs(fileTo, true))
                {
                    UIUtil.ShowWarningDialog(this, String.Format(lng_cant_write_img, " player.jpg"));
                }
            }

            #endregion

            // Materials:: Until we create a COM API, we have to create a collateral temp file storage...

            List<string> tmpList = new List<string>();

            // Each .mtl resource is written to a temp file and imported with "materials-RD.mtl" as
            // the third argument. Its path is kept so it can be deleted later. A failed import
            // only warns.
            List<FileResourceItem> lstretr = Main.Data.FindResourcesByExt("mtl");
            if (lstretr != null && lstretr.Count() > 0)
            {
                foreach (FileResourceItem f in lstretr)
                {
                    string tmpPath = f.SaveAsTempFile(false, true);
                    tmpList.Add(tmpPath);

                    string msgerr;
                    if (!SolidEdgeUtil.ImportMaterialsByFile(Main.SEApp, tmpPath, "materials-RD.mtl", out msgerr))
                    {
                        UIUtil.ShowWarningDialog(this, String.Concat("ImportMaterialByFile(", f.Name, "): ", msgerr));
                    }
                }
            }

            // .xmtl resources follow the same steps as the .mtl ones.
            List<FileResourceItem> lstxmtl = Main.Data.FindResourcesByExt("xmtl");
            if (lstxmtl != null && lstxmtl.Count() > 0)
            {
                foreach (FileResourceItem f in lstxmtl)
                {
                    string tmpPath = f.SaveAsTempFile(false, true);
                    tmpList.Add(tmpPath);

                    string msgerr;
                    if (!SolidEdgeUtil.ImportMaterialsByFile(Main.SEApp, tmpPath, "materials-RD.mtl", out msgerr))
                    {
                        UIUtil.ShowWarningDialog(this, String.Concat("ImportMaterialByFile(", f.Name, "): ", msgerr));
                    }
                }
            }

            // The temp files are deleted only after every import has been attempted.
            foreach (string f in tmpList)
            {
                File.Delete(f);
            }
        }

        //----------          SAVE/LOAD PROFILE  

        public static string initProfileDir = String.Empty;

        private void btnProfile_Click(object sender, EventArgs e)
        {
            // SHIFT+Click saves the current values, and a plain click loads a file.
            if (WinUtility.IsShiftPressed())
            {
                SaveInputProfile();
            }
            else
            {
                LoadInputProfile();
            }
        }

        private void SaveInputProfile()
        {
            try
            {
                // Saving is allowed only in Player or Completed state. Player saves the live form
                // values, while Completed saves LastCommittedValues from the last submit.
                E_PAGESTATE state = _webBrowser.GetPageState();
                if (state != E_PAGESTATE.Player && state != E_PAGESTATE.Completed) return;

                // The static folder starts at Main.AsmPath and then follows the last folder used,
                // for both load and save.
                if (String.IsNullOrEmpty(initProfileDir)) initProfileDir = Main.AsmPath;

                string selFileName;
                string predat;
                Dictionary<String, String> param;

                // The dialog is shown inside the ThemeDisabled scope, which is disposed as soon as
                // the dialog returns.
                using (SolidEdgeUtil.ThemeDisabled(Main.SEApp))
                {
                    saveFileDialog1.Filter = LanguageManager.LNG("ucPagePlayer_input_vals", @"Input Values (*.dat)|*.dat");
                    saveFileDialog1.Title = LanguageManager.LNG("ucPagePlayer_save_vals", @"Save input values to file");
                    saveFileDialog1.AutoUpgradeEnabled = true;
                    saveFileDialog1.CheckPathExists = true;
                    saveFileDialog1.OverwritePrompt = true;
                    saveFileDialog1.InitialDirectory = initProfileDir;

                    DialogResult result = saveFileDialog1.ShowDialog(Main.Window);
                    if (result != DialogResult.OK) return;
                }

                selFileName = saveFileDialog1.FileName;

                // The file format is a [VALUES] header followed by one "name=value" line per
                // entry, for example "Width=120".
                predat = "[VALUES]" + Environment.NewLine;
                initProfileDir = Path.GetDirectoryName(selFileName);

                if (state == E_PAGESTATE.Player)
                {
                    param = _webBrowser.GetFormValues();
                }
                else
                {
                    param = Main.Compiler.LastCommittedValues;
                }

                // Nothing is written when there are no values, so no empty profile file is
                // created.
                if (param == null || param.Count == 0)
                {
                    UIUtil.ShowWarningDialog(this, "Current input has no value to save.");
                    return;
                }

                foreach (string s in param.Keys)
                {
                    string line = s + "=" + param[s] + Environment.NewLine;
                    predat = predat + line;
                }

                // The text is written as UTF-16 through Encoding.Unicode. File.ReadAllLines in
                // LoadInputProfile detects this from the byte-order mark.
                File.WriteAllText(selFileName, predat, Encoding.Unicode);
                UIUtil.ShowInfoDialog(this, LanguageManager.LNG("ucPagePlayer_vals_saved", "Input values saved."));
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void LoadInputProfile()
        {
            try
            {
                // Loading is allowed only in Player state. The loaded values replace
                // LastCommittedValues, and the reload lets GetWebPage lay them over the computed
                // initial values.
                if (_webBrowser.GetPageState() != E_PAGESTATE.Player) return;

                if (String.IsNullOrEmpty(initProfileDir)) initProfileDir = Main.AsmPath;

                string selFileName;
                string[] data;

                using (SolidEdgeUtil.ThemeDisabled(Main.SEApp))
                {
                    openFileDialog1.Filter = LanguageManager.LNG("ucPagePlayer_input_vals", @"Input Values (*.dat)|*.dat");
                    openFileDialog1.Title = LanguageManager.LNG("ucPagePlayer_load_vals", @"Load input values from file");
                    openFileDialog1.AutoUpgradeEnabled = true;
                    openFileDialog1.CheckFileExists = true;
                    openFileDialog1.FileName = null;
                    openFileDialog1.InitialDirectory = initProfileDir;

                    DialogResult result = openFileDialog1.ShowDialog(Main.Window);
                    if (result != DialogResult.OK) return;
                }

                selFileName = openFileDialog1.FileName;

                data = File.ReadAllLines(selFileName);
                // An empty file returns before the cache is touched.
                if (data.Length == 0) return;

                initProfileDir = Path.GetDirectoryName(selFileName);

                // The cache is replaced before parsing. A file with no "name=value" lines
                // therefore leaves it empty, and no reload happens.
                Main.Compiler.LastCommittedValues = new Dictionary<string, string>();

                #region foreach
                foreach (string line in data)
                {
                    // Lines without '=' are skipped, including the [VALUES] header.
                    if (!line.Contains("=")) continue;

                    // The split is at the first '=' only, so "Note=a=b" gives the name Note and
                    // the value "a=b".
                    string name = line.Split("=".ToCharArray(), 2)[0];
                    string arg = line.Split("=".ToCharArray(), 2)[1];

                    Main.Compiler.LastCommittedValues.Add(name, arg);
                }
                #endregion

                if (Main.Compiler.LastCommittedValues.Count == 0) return;

                OnReloadPage();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }


        //=================================  MOUSE PICKER  =========================================

        public void DoMeasurePicker(string FieldName, bool angle)
        {
            // Starts a two-pick measurement for the named field. CTRL+Click clears the field
            // instead. The first pick is highlighted and the status bar asks for the second. The
            // second pick triggers SetMeasure and EndPicker. The picker's end callback also calls
            // EndPicker.
            if (String.IsNullOrEmpty(FieldName)) return;

            InputField iField = Main.Data.GetFieldByName(FieldName);
            if (iField == null) return;

            // Any earlier picker session is ended first, so PickedObjects starts empty.
            EndPicker();

            if (WinUtility.IsCtrlPressed())
            {
                SetFieldValue(FieldName, "");
                return;
            }

            Action eav = delegate ()
            {
                EndPicker();
            };

            Action<Object> pickAction = delegate (Object obj)
            {
                if (obj == null) return;

                switch (PickedObjects.Count())
                {
                    // The first pick is highlighted with true and the second with false in the
                    // Main.Highlight call.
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
                    case 1:
                        PickedObjects.Add(obj);
                        Main.Highlight(obj, false);
                        break;
                }

                // Two picks complete a measurement, and EndPicker then clears them for the next
                // session.
                if (PickedObjects.Count() > 1)
                {
                    SetMeasure(PickedObjects, iField, angle);
                    EndPicker();
                }
            };

            // The cross cursor is set only for measuring. EndPicker restores the normal cursor.
            Main.CursorCross();

            _picker = new MousePickerManager(Main.SEApp, pickAction, eav);

            if (angle)
            {
                _picker.StartCommand(SolidEdgePicker.PickerMode.measure_angles);
                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Angl_PickFirstPoint, 0);
            }
            else
            {
                _picker.StartCommand(SolidEdgePicker.PickerMode.measure_lengths);
                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Dist_PickFirstPoint, 0);
            }

        }

        public void DoModelPicker(string FieldName, bool Multi)
        {
            // Each pick is appended, and SetModels rewrites the field with all picks so far.
            // Single mode ends after the first pick. Multi mode keeps collecting until the
            // picker's end callback runs EndPicker.
            if (String.IsNullOrEmpty(FieldName)) return;

            InputField iField = Main.Data.GetFieldByName(FieldName);
            if (iField == null) return;

            EndPicker();

            // CTRL+Click clears the field without starting a picker.
            if (WinUtility.IsCtrlPressed())
            {
                SetFieldValue(FieldName, "");
                return;
            }

            Action eav = delegate ()
            {
                EndPicker();
            };

            Action<Object> pickAction = delegate (object obj)
            {
                if (obj == null) return;

                switch (PickedObjects.Count())
                {
                    case 0:
                        PickedObjects.Add(obj);
                        Main.Highlight(obj, true);
                        break;
                    default:
                        PickedObjects.Add(obj);
                        Main.Highlight(obj, false);
                        break;
                }

                SetModels(PickedObjects, iField, Multi);

                if (!Multi)
                {
                    EndPicker();
                }
            };

            _picker = new MousePickerManager(Main.SEApp, pickAction, eav);

            // Both modes start the picker in models mode. Only the status-bar prompt differs.
            if (Multi)
            {
                _picker.StartCommand(SolidEdgePicker.PickerMode.models);
                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Modl_PickMultiModel, 0);
            }
            else
            {
                _picker.StartCommand(SolidEdgePicker.PickerMode.models);
                Main.SetSolidEdgeStatusBarMessage(Lng_StatusBar_Modl_PickSingleModel, 0);
            }

        }

        private void SetMeasure(List<object> PickedObjects, InputField iField, bool angle)
        {
            try
            {
                // A value is set only with exactly two picks, and one pick leaves the field alone.
                // The result is converted from database units to the current length or angle unit
                // and rounded to 2 decimals. The unit description is appended when the field has
                // ALLOWUOM, so a raw 12.3456 becomes 12.35 followed by the unit text.
                switch (PickedObjects.Count())
                {
                    case 0:
                        return;
                    case 1:
                        break;
                    case 2:
                        // get measured value in current UOM
                        object o1 = PickedObjects[0];
                        object o2 = PickedObjects[1];

                        if (o1 == null || o2 == null) return;


                        string un = string.Empty;
                        string key = iField.Name;
                        double value = 0;

                        bool showUOM = iField.Options.SafeContains(Const.Tag_Input_ALLOWUOM);

                        if (angle)
                        {
                            // A failed measurement returns before SetFieldValue, so the field
                            // keeps its value.
                            if (!SolidEdgeUtil.MeasureAngle(Main.KeyContext, o1, o2, null, out value))
                            {
                                return;
                            }

                            value = Math.Round(UOMUtil.Value_Database_To_Unit(value, SolidEdgeUtil.E_UType.Angle,
                                HtmlInputManager.lUnitDef, HtmlInputManager.aUnitDef), 2);

                            // The unit suffix comes from the angle unit here and from the length
                            // unit in the other branch.
                            if (showUOM) un = SystemUtil.GetDescriptionFromEnum(HtmlInputManager.aUnitDef);
                        }
                        else
                        {
                            if (!SolidEdgeUtil.MeasureDistance(Main.KeyContext, o1, o2, out value))
                            {
                                return;
                            }

                            value = Math.Round(UOMUtil.Value_Database_To_Unit(value, SolidEdgeUtil.E_UType.Length,
                                HtmlInputManager.lUnitDef, HtmlInputManager.aUnitDef), 2);


                            if (showUOM) un = SystemUtil.GetDescriptionFromEnum(HtmlInputManager.lUnitDef);

                        }

                        // The formatted number and the optional unit text form the new field
                        // value.
                        string val = SafeUtil.ValToStr(value) + un;

                        SetFieldValue(key, val);

                        break;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void SetModels(List<object> PickedObjects, InputField iField, bool multi)
        {
            try
            {
                // Each pick becomes a model moniker, empty monikers are dropped, and duplicates
                // are removed in first-seen order. The names are joined with new lines. Example:
                // picks A, B, A give "A" and "B" on two lines.
                if (PickedObjects.Count() == 0) return;

                List<string> nameList = new List<string>();

                #region foreach
                foreach (Object obj in PickedObjects)
                {
                    string model = SolidEdgeUtil.GetModelMoniker(Main.KeyContext, obj, true);
                    if (!String.IsNullOrEmpty(model))
                    {
                        nameList.Add(model);
                    }
                }
                #endregion

                string key = iField.Name;
                string val = string.Join(Environment.NewLine, nameList.Distinct().ToArray());

                SetFieldValue(key, val);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void SetFieldValue(string field, string value)
        {
            // Sets the value in the page, then mirrors it into the browser's form state. The
            // change pipeline then runs with the old and new values, so dependent fields update as
            // if the user had typed the value.
            _webBrowser.SetFieldValue(field, value);

            Dictionary<string, WebFormFieldState> formState = _webBrowser.FormState();
            WebFormFieldState fs = formState[field];

            string OldValue = fs.CurrentValue;
            fs.CurrentValue = value;

            OnWebBrowserChange(new WebBrowserChangeEventArgs(field, OldValue, value));
        }


        private void EndPicker()
        {
            // Works with or without an active picker. It clears picks and highlights, disposes any
            // picker, resets the status bar to the page description and restores the cursor.
            PickedObjects.Clear();

            Main.ClearHighlight();

            if (_picker != null) _picker.Dispose();
            _picker = null;

            Main.SEApp.StatusBar = lng_pageDesc;

            Main.CursorNormal();
        }


        //==========================================================================================

        private void PageDispose(bool disposing)
        {
            try
            {
                // Every handler attached in AddBrowser and GetRunner is detached before disposal,
                // so no event fires into a half-disposed page. Errors are swallowed, and the rest
                // of Dispose still runs.
                if (disposing)
                {
                    // freeze events!

                    if (_picker != null)
                    {
                        // An active pick is ended while Main is still set, since EndPicker uses
                        // it.
                        EndPicker();
                    }

                    if (_webBrowser != null)
                    {
                        _webBrowser.Submit -= _webBrowser_Submit;
                        _webBrowser.Change -= _webBrowser_Change;
                        _webBrowser.Button -= _webBrowser_Button;
                        _webBrowser.Resource -= _webBrowser_Resource;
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
                        // The render task is disposed last among the page objects.
                        _webRenderer.Dispose();
                        _webRenderer = null;
                    }

                    // Main is cleared only after every step above that needs it has run.
                    Main = null;
                }
            }
            catch (Exception)
            {
                // ignore, we are disposing
            }
        }

        protected override void Dispose(bool disposing)
        {
            // Page cleanup runs before the designer components and the base control are disposed.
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
            this.btnProfile.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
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
            this.btnReload.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
            this.btnReload.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnReload.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RePlay_16;
            this.btnReload.Location = new System.Drawing.Point(366, 0);
            this.btnReload.Margin = new System.Windows.Forms.Padding(0);
            this.btnReload.Name = "btnReload";
            this.btnReload.Size = new System.Drawing.Size(27, 27);
            this.btnReload.TabIndex = 89;
            this.toolTip1.SetToolTip(this.btnReload, "Reload Input Page\r\nUse CTRL for VariableWatcher, SHIFT for oading in a separate" +
        " browser for Debug");
            this.btnReload.UseVisualStyleBackColor = false;
            this.btnReload.Click += new System.EventHandler(this.btnReload_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnHelp.FlatAppearance.BorderSize = 0;
            this.btnHelp.FlatAppearance.MouseOverBackColor = System.Drawing.SystemColors.Highlight;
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
        /// Armed by CTRL+Reload. It is cleared once the VarWatcher has been shown at the end of the
        /// next render.
        /// </summary>
        private Boolean _VarWatcherShowArmed;

        private void DisableHeaderButtons()
        {
            // Called through InvokeIfRequired from _webBrowser_Submit before the runner starts.
            // UpdateUI enables these buttons again.
            btnReload.Enabled = false;
            btnProfile.Enabled = false;
        }

        #endregion
    }
}
