/*
 * Runs a configuration of the open assembly on a background STA thread. It walks the ordered
 * models, compiles each model's rules and executes its actions, then runs the collected deferred
 * actions in a second pass. Progress and play, pause, step and abort buttons are shown on a web
 * page. The worker thread and the button handler share the _state, _abort, _step and _fail flags
 * without locking. The worker only reads these flags at checkpoints between models and actions.
 * Calls go in this order: the constructor registers with the edge bar control and subscribes to
 * the browser, GoConfigure starts the thread, the worker clears its registration in a finally
 * block, and Dispose removes the browser subscription.
 */
using Newtonsoft.Json;
using GardeFen.BaseAddin;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.DesignConfigAddin.Actions;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Utils;
using GardeFen.DesignConfigAddin.Web;
using GardeFen.Managers;
using SolidEdge.Assembly.Interop;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using System.Threading;
using System.Windows.Forms;

namespace GardeFen.DesignConfigAddin.Engine
{
    public partial class ExpressRunner : IDisposable
    {
        /// <summary>
        /// Edge bar control that supplies the assembly document, compiler, model data, settings and
        /// application object. The constructor registers this runner with it, and the worker's
        /// finally block unregisters it.
        /// </summary>
        private MyEdgeBarControl _main;
        #region Public

        /// <summary>
        /// Used by the LOG command to bring the window of the program that opens the saved log to
        /// the front.
        /// </summary>
        [DllImport("USER32.DLL", EntryPoint = "SetForegroundWindow")]
        public static extern bool SetForegroundWindow(IntPtr hWnd);


        /// <summary>
        /// Each member name must match a case string in Browser_Button, because SetCommand passes
        /// the enum's ToString result to that handler. Renaming a member silently makes its command
        /// do nothing.
        /// </summary>
        public enum E_RUNNER_COMMAND
        {
            STOP,
            ABORT,
            PAUSE,
            PLAY,
            STEP,
            RESTART,
            LOG,
            PACKANDGO
        }

        /// <summary>
        /// In stop and pause, every call to _PlayPauseAbortStateMachine waits until a step or an
        /// abort is requested. Only play lets the run go straight through.
        /// </summary>
        public enum E_RUNNER_STATE
        {
            stop,
            play,
            pause
        }

        /// <summary>
        /// Raised on the worker thread before each action that runs while debug mode is on, so
        /// handlers that touch UI must marshal themselves.
        /// </summary>
        public event EventHandler<DebuggerStepEventArgs> DebuggerStep;


        /// <summary>
        /// Copies the delegate into a local first, so an unsubscribe on another thread between the
        /// null check and the call cannot cause a null invocation.
        /// </summary>
        protected virtual void OnDebuggerStep(DebuggerStepEventArgs e)
        {
            EventHandler<DebuggerStepEventArgs> handler = DebuggerStep;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Raised once for each breakpointed action, just before that action's DebuggerStep. By
        /// then the run has already switched into debug mode.
        /// </summary>
        public event EventHandler<DebuggerStepEventArgs> DebuggerAttach;


        /// <summary>
        /// Uses the same local-copy pattern as OnDebuggerStep so the event stays thread-tolerant.
        /// </summary>
        protected virtual void OnDebuggerAttach(DebuggerStepEventArgs e)
        {
            EventHandler<DebuggerStepEventArgs> handler = DebuggerAttach;
            if (handler != null)
            {
                handler(this, e);
            }
        }

        /// <summary>
        /// Written both by the worker thread and by the button handler, so a value read here can
        /// change immediately afterwards.
        /// </summary>
        public ExpressRunner.E_RUNNER_STATE State
        {
            get { return _state; }
        }

        /// <summary>
        /// True when any failure source is set: a user abort, the failure flag, an exception caught
        /// by the worker, or a failed last compiler result. LastErrors starts as Ok in the
        /// constructor, so the Failed access does not meet null on a fresh runner.
        /// </summary>
        public bool IsAbortOrFail
        {
            get { return (_abort || _fail || LastException != null || LastErrors.Failed); }
        }

        /// <summary>
        /// Plain negation of IsAbortOrFail. A runner that has never run, with LastErrors still Ok,
        /// therefore reports success.
        /// </summary>
        public bool IsSuccess
        {
            get { return     !IsAbortOrFail; }
        }

        /// <summary>
        /// A paused run counts as running, because only stop is treated as idle.
        /// </summary>
        public bool IsRunning
        {
            get { return State != E_RUNNER_STATE.stop; }
        }

        /// <summary>
        /// Null until GoConfigure creates the worker. Each call replaces it with a new thread.
        /// </summary>
        public Thread RunnerThread
        {
            get { return _runner; }
        }

        /// <summary>
        /// Set only by the worker's catch-all handler. Only the constructor clears it, so it keeps
        /// its value across later runs of the same runner.
        /// </summary>
        public Exception LastException
        {
            get { return _LastException; }
        }


        /// <summary>
        /// The worker replaces this only on abort or failure. A successful run leaves whatever the
        /// previous run or the constructor stored.
        /// </summary>
        public CompilerResult LastErrors
        {
            get
            {
                return _LastErrors;
            }
        }
        #endregion



        #region Private Fields

        /// <summary>
        /// Web view that shows runner.htm and completed.htm. Its Button event is the entry point
        /// for the control buttons.
        /// </summary>
        IWebBrowserProxy _browser;
        LogManager _log;
        /// <summary>
        /// Created anew for every run in _StartConfigure. Its change event forwards each progress
        /// update to the browser.
        /// </summary>
        ProgressManager PBar;
        /// <summary>
        /// Can switch from false to true in the middle of a run when a breakpointed action is
        /// reached, and it then stays true for the rest of that run.
        /// </summary>
        bool _debug;
        /// <summary>
        /// When true, GoConfigure rethrows startup errors to the caller, and the worker shows no
        /// dialogs, thumbnail or result page.
        /// </summary>
        bool _noui;
        E_RUNNER_STATE _state;
        /// <summary>
        /// Once set, _PlayPauseAbortStateMachine returns false at every checkpoint. Both passes
        /// then stop and the result reports the user abort.
        /// </summary>
        bool _abort;
        /// <summary>
        /// One-shot release for the pause wait. Each checkpoint that sees it clears it again, so
        /// one Step lets exactly one checkpoint through.
        /// </summary>
        bool _step;
        bool _fail;
        /// <summary>
        /// Copied from the runner context when an action requests a restart. At the end it selects
        /// the restart page instead of the completed page and skips the thumbnail.
        /// </summary>
        bool _exitRestartPending;
        Thread _runner;
        Exception _LastException;
        CompilerResult _LastErrors;

        #region Language Indexes
        /// <summary>
        /// Each lng_ field holds English text that Translate replaces through LanguageManager.
        /// Format placeholders must survive translation, or the callers that use string.Format fall
        /// back or throw.
        /// </summary>
        string lng_abort_execution = "Do you want to abort the current configuration?";

        string lng_config_init = "Configuration Initializing...";
        string lng_collecting_elements = "Collecting model elements...";
        /// <summary>
        /// CreateTopMessage fills the placeholders with {0} the model name, {1} the step and {2}
        /// the step count.
        /// </summary>
        string lng_current_step = "Step {1} of {2}<br>Model [{0}]";
        /// <summary>
        /// CreateBottomMessage fills the placeholders with {0} the action description, {1} the rule
        /// number and {2} the rule count.
        /// </summary>
        string lng_current_rule = "Rule {1} of {2}<br>{0}";
        string lng_rule_warning = "Rule recompute warning";
        string lng_evaluating_rules = "Evaluating rules...";
        string lng_aborted_byuser = "Aborted by user";
        string lng_config_completed = "Configuration completed";
        string lng_config_failed = "Configuration failed";

        /// <summary>
        /// Filled with the product name, the executing assembly's version and the current date and
        /// time for the log header.
        /// </summary>
        string lng_log_config_started = "{0} V{1} - Started on: {2}";
        string lng_log_main_asm = "Main Assembly: {0} - {1}";
        string lng_log_params = "Input Parameters: {0}";
        string lng_log_run_cond = "RunCondition: {0}";
        string lng_log_run_cond_false = "RunCondition: {0} --> False | SKIP {1}";
        string lng_log_run_cond_true = "RunCondition: {0} --> True";
        string lng_log_suppressed = "*SUPPRESSED* {0}";
        string lng_log_varset_source = "VariableSet[{0}]/VAR={1}";
        string lng_log_varset = "SET Variable";
        string lng_log_propset_source = "PropertySet[{0}]/PROP={1}";
        string lng_log_propset = "SET Property";
        string lng_log_featsuppr_source = "FeatureSupress[{0}]/FEAT={1}";
        string lng_log_featsuppr = "FEATURE Suppress";
        string lng_log_matset_source = "MaterialSet[{0}]/MAT={1}";
        string lng_log_matset = "SET Material";
        string lng_log_facestyleset_source = "FaceStyleSet[{0}]/STYLE={1}";
        string lng_log_facestyleset = "SET FaceStyle";
        string lng_log_secmd_source = "SolidEdge Command[{0}]/CMD={1}";
        string lng_log_secmd_unknown = "Unknown SolidEdge Command: {0}";
        string lng_log_secmd = "SOLIDEDGECOMMAND";
        string lng_log_saveas_source = "SaveAs[{0}]/TARGET=";
        string lng_log_saveas = "SaveAs";
        string lng_log_mdl_remove_source = "ModelRemove[{0}]/{1}";
        string lng_log_mdl_remove = "Model Remove";
        string lng_log_mdl_rename_source = "ModelRename[{0}]/NAME={1}";
        string lng_log_mdl_rename_null_filename = "Rename rule produced an empty filename";
        string lng_log_mdl_rename = "Model Rename";
        string lng_log_mdl_replace_source = "ModelReplace[{0}]/SOURCE={1}";
        string lng_log_mdl_replace_empty = "Replace with empty not allowed.";
        string lng_log_mdl_replace_unk_entity = "Unknown replace entity type: {0}";
        string lng_log_mdl_replace_notimpl = "Unimplemented replace type: {0}";
        string lng_log_mdl_replace_byexp = "ModelReplace/EXP[{0}]";
        string lng_log_cantparse_byexp = "Cannot parse BY_EXP reference file: {0}";
        string lng_log_mdl_rename_byexp = "Model Rename BY_EXP";
        string lng_log_mdl_replace_foa = "ModelReplace/FOA[{0}]";
        string lng_log_mdl_replace_alt = "ModelReplace/ALT[{0}]";
        string lng_log_mdl_replace_res = "ModelReplace/RES[{0}]";
        string lng_log_mdl_replace_file = "ModelReplace/FILE[{0}]";
        string lng_log_cant_locate_file = "Cannot locate file: {0}";
        string lng_log_cant_find_res = "Cannot find resource file: {0}";
        string lng_log_update_model = "UpdateModel [{0}]";
        string lng_log_full_recompute = "FULL RECOMPUTE";
        string lng_log_rest_delay_update = "Recomputing models from latest DELAY_UPDATE command";
        string lng_log_see_details = "<b>See process log for full details.</b>";

        /// <summary>
        /// The web_ strings are shown on the runner and completed pages as the title and button
        /// captions.
        /// </summary>
        string lng_web_title = "Configuration in progress...";

        string lng_web_btn_abort = "Abort";
        string lng_web_btn_play = "Play";
        string lng_web_btn_pause = "Pause";
        string lng_web_btn_step = "Step";
        string lng_web_btn_restart = "Restart";
        string lng_web_btn_log = "Log";
        string lng_web_btn_packandgo = "Pack & Go";

        string lng_log_model_override_exp = "Model Override: {0}";
        #endregion

        #endregion

        /// <summary>
        /// Reassigns every text field from LanguageManager.LNG, passing its key and the field's
        /// current value. It runs once in the constructor and again at the start of the worker
        /// thread, whose CurrentUICulture is set from LanguageManager. The button captions use keys
        /// with a web_ prefix, while the other fields use runner_.
        /// </summary>
        private void Translate()
        {
            lng_abort_execution = LanguageManager.LNG("runner_abort_execution", lng_abort_execution);
            lng_config_init = LanguageManager.LNG("runner_config_init", lng_config_init);
            lng_collecting_elements = LanguageManager.LNG("runner_collecting_elements", lng_collecting_elements);
            lng_current_step = LanguageManager.LNG("runner_current_step", lng_current_step);
            lng_current_rule = LanguageManager.LNG("runner_current_rule", lng_current_rule);
            lng_rule_warning = LanguageManager.LNG("runner_rule_warning", lng_rule_warning);
            lng_evaluating_rules = LanguageManager.LNG("runner_evaluating_rules", lng_evaluating_rules);
            lng_aborted_byuser = LanguageManager.LNG("runner_aborted_byuser", lng_aborted_byuser);
            lng_config_completed = LanguageManager.LNG("runner_config_completed", lng_config_completed);
            lng_config_failed = LanguageManager.LNG("runner_config_failed", lng_config_failed);
            lng_log_config_started = LanguageManager.LNG("runner_log_config_started", lng_log_config_started);
            lng_log_main_asm = LanguageManager.LNG("runner_log_main_asm", lng_log_main_asm);
            lng_log_params = LanguageManager.LNG("runner_log_params", lng_log_params);
            lng_log_run_cond = LanguageManager.LNG("runner_log_run_cond", lng_log_run_cond);
            lng_log_run_cond_false = LanguageManager.LNG("runner_log_run_cond_false", lng_log_run_cond_false);
            lng_log_run_cond_true = LanguageManager.LNG("runner_log_run_cond_true", lng_log_run_cond_true);
            lng_log_suppressed = LanguageManager.LNG("runner_log_suppressed", lng_log_suppressed);
            lng_log_varset_source = LanguageManager.LNG("runner_log_varset_source", lng_log_varset_source);
            lng_log_varset = LanguageManager.LNG("runner_log_varset", lng_log_varset);
            lng_log_propset_source = LanguageManager.LNG("runner_log_propset_source", lng_log_propset_source);
            lng_log_propset = LanguageManager.LNG("runner_log_propset", lng_log_propset);
            lng_log_featsuppr_source = LanguageManager.LNG("runner_log_featsuppr_source", lng_log_featsuppr_source);
            lng_log_featsuppr = LanguageManager.LNG("runner_log_featsuppr", lng_log_featsuppr);
            lng_log_matset_source = LanguageManager.LNG("runner_log_matset_source", lng_log_matset_source);
            lng_log_matset = LanguageManager.LNG("runner_log_matset", lng_log_matset);
            lng_log_facestyleset_source = LanguageManager.LNG("runner_log_facestyleset_source", lng_log_facestyleset_source);
            lng_log_facestyleset = LanguageManager.LNG("runner_log_facestyleset", lng_log_facestyleset);
            lng_log_secmd_source = LanguageManager.LNG("runner_log_secmd_source", lng_log_secmd_source);
            lng_log_secmd_unknown = LanguageManager.LNG("runner_log_secmd_unknown", lng_log_secmd_unknown);
            lng_log_secmd = LanguageManager.LNG("runner_log_secmd", lng_log_secmd);
            lng_log_saveas_source = LanguageManager.LNG("runner_log_saveas_source", lng_log_saveas_source);
            lng_log_saveas = LanguageManager.LNG("runner_log_saveas", lng_log_saveas);
            lng_log_mdl_remove_source = LanguageManager.LNG("runner_log_mdl_remove_source", lng_log_mdl_remove_source);
            lng_log_mdl_remove = LanguageManager.LNG("runner_log_mdl_remove", lng_log_mdl_remove);
            lng_log_mdl_rename_source = LanguageManager.LNG("runner_log_mdl_rename_source", lng_log_mdl_rename_source);
            lng_log_mdl_rename_null_filename = LanguageManager.LNG("runner_log_mdl_rename_null_filename", lng_log_mdl_rename_null_filename);
            lng_log_mdl_rename = LanguageManager.LNG("runner_log_mdl_rename", lng_log_mdl_rename);
            lng_log_mdl_replace_source = LanguageManager.LNG("runner_log_mdl_replace_source", lng_log_mdl_replace_source);
            lng_log_mdl_replace_empty = LanguageManager.LNG("runner_log_mdl_replace_empty", lng_log_mdl_replace_empty);
            lng_log_mdl_replace_unk_entity = LanguageManager.LNG("runner_log_mdl_replace_unk_entity", lng_log_mdl_replace_unk_entity);
            lng_log_mdl_replace_notimpl = LanguageManager.LNG("runner_log_mdl_replace_notimpl", lng_log_mdl_replace_notimpl);
            lng_log_mdl_replace_byexp = LanguageManager.LNG("runner_log_mdl_replace_byexp", lng_log_mdl_replace_byexp);
            lng_log_cantparse_byexp = LanguageManager.LNG("runner_log_cantparse_byexp", lng_log_cantparse_byexp);
            lng_log_mdl_rename_byexp = LanguageManager.LNG("runner_log_mdl_rename_byexp", lng_log_mdl_rename_byexp);
            lng_log_mdl_replace_foa = LanguageManager.LNG("runner_log_mdl_replace_foa", lng_log_mdl_replace_foa);
            lng_log_mdl_replace_alt = LanguageManager.LNG("runner_log_mdl_replace_alt", lng_log_mdl_replace_alt);
            lng_log_mdl_replace_res = LanguageManager.LNG("runner_log_mdl_replace_res", lng_log_mdl_replace_res);
            lng_log_mdl_replace_file = LanguageManager.LNG("runner_log_mdl_replace_file", lng_log_mdl_replace_file);
            lng_log_cant_locate_file = LanguageManager.LNG("runner_log_cant_locate_file", lng_log_cant_locate_file);
            lng_log_cant_find_res = LanguageManager.LNG("runner_log_cant_find_res", lng_log_cant_find_res);
            lng_log_update_model = LanguageManager.LNG("runner_log_update_model", lng_log_update_model);
            lng_log_full_recompute = LanguageManager.LNG("runner_log_full_recompute", lng_log_full_recompute);
            lng_log_rest_delay_update = LanguageManager.LNG("runner_log_rest_delay_update", lng_log_rest_delay_update);
            lng_web_title = LanguageManager.LNG("web_config_inprogress", lng_web_title);
            lng_web_btn_abort = LanguageManager.LNG("web_abort", lng_web_btn_abort);
            lng_web_btn_play = LanguageManager.LNG("web_play", lng_web_btn_play);
            lng_web_btn_pause = LanguageManager.LNG("web_pause", lng_web_btn_pause);
            lng_web_btn_step = LanguageManager.LNG("web_step", lng_web_btn_step);
            lng_web_btn_restart = LanguageManager.LNG("web_restart", lng_web_btn_restart);
            lng_web_btn_log = LanguageManager.LNG("web_log", lng_web_btn_log);
            lng_web_btn_packandgo = LanguageManager.LNG("web_pack_go", lng_web_btn_packandgo);
            lng_log_model_override_exp = LanguageManager.LNG("runner_log_model_override_exp", lng_log_model_override_exp);
        }

        /// <summary>
        /// Translates the texts, stores the collaborators, starts in the stop state with an Ok
        /// LastErrors, registers with the edge bar control and subscribes to the browser buttons.
        /// From that point the runner receives button clicks until Dispose removes the handler.
        /// </summary>
        public ExpressRunner(MyEdgeBarControl main, LogManager log, IWebBrowserProxy browser) : base()
        {
            _runner = null;
            _LastException = null;
            _LastErrors = null;

            Translate();

            _main = main;
            _log = log;
            _browser = browser;
            _runner = null;
            _state = E_RUNNER_STATE.stop;
            _LastException = null;
            _LastErrors = CompilerResult.Ok();

            // Pairs with SetCurrentRunner(null) in the worker's finally block.
            _main.SetCurrentRunner(this);

            // This subscription is how web page buttons reach Browser_Button. Dispose is the only
            // place that removes it.
            browser.Button += Browser_Button;
        }

        /// <summary>
        /// Prepares the log and starts the worker, then returns at once while the configuration
        /// continues on the new thread. Startup errors are rethrown in no-UI mode and shown in a
        /// dialog otherwise.
        /// </summary>
        public void GoConfigure(bool debug, bool noui)
        {
            try
            {
                _debug = debug;
                _noui = noui;

                // The log is cleared first, so each run's log starts with its own header.
                _log.Clear();

                var sb = new StringBuilder();
                sb.AppendLine();
                sb.AppendLine(string.Format(lng_log_config_started, "Design Configurator", System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString(), System.DateTime.Now.ToString()));
                sb.AppendLine(string.Format(lng_log_main_asm, _main.AsmDoc.Name, _main.AsmDoc.FullName));
                // Records the value of the Input variable as a constant, so the log shows the
                // parameters the run started with.
                sb.AppendLine(string.Format(lng_log_params, _main.Compiler.Runtime.GetVarValueAsConst("Input")));
                sb.AppendLine("===========================================================================================");
                _log.AddHeader(sb.ToString());

                // The thread is a background thread, so it does not keep the process alive. Its UI
                // culture is set before it starts, so the Translate call inside the worker sees
                // that culture.
                _runner = new Thread(_StartConfigure) { Name = "Thread Configure", Priority = ThreadPriority.Normal, IsBackground = true, CurrentUICulture = LanguageManager.GetCurrentUICulture() };
                // The apartment state must be set before Start. STA is what the COM calls and the
                // OLE message filter registered on this thread require.
                _runner.SetApartmentState(ApartmentState.STA);
                _runner.Start();
            }
            catch (Exception ex)
            {
                if (noui) throw ex;
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }


        /// <summary>
        /// Worker body. The outer try/finally makes sure the message filter is revoked, the toolbar
        /// unlocked and the runner and context registrations cleared even when the run throws.
        /// Inside, it runs the first pass over all models, a final assembly update, and the
        /// deferred pass. It then reaches the ending label, which builds the result page.
        /// </summary>
        void _StartConfigure()
        {
            try
            {
                try
                {
                    Translate();

                    _main.LockToolbar(true, _debug);

                    // Registered on this worker thread, and revoked on the same thread in the
                    // finally block.
                    OleMessageFilter.Register();

                    SolidEdgeActions.ResetState();

                    // The per-run flags are reset here, on the worker, before the page is shown.
                    _state = E_RUNNER_STATE.play;
                    _abort = false;
                    _fail = false;
                    _exitRestartPending = false;


                    // Both pages come from the web target folder. The runner page is shown now,
                    // and the completed page only at the end.
                    var targetDir = PathUtil.GetWebTargetPath();
                    var pRunner = System.IO.Path.Combine(targetDir, "runner.htm");
                    var pCompleted = System.IO.Path.Combine(targetDir, "completed.htm");

                    _browser.NavigateToFile(pRunner);
                    _browser.SetupHtmlRunner(lng_config_init, lng_collecting_elements, lng_web_title,
                        lng_web_btn_abort, lng_web_btn_play, lng_web_btn_pause, lng_web_btn_step);

                    // A debug run starts paused, so the first checkpoint waits for Play or Step.
                    // All rules are evaluated up front, and any warning dialog is marshaled to the
                    // UI thread because this code runs on the worker.
                    if (_debug)
                    {
                        SetWebRunner_PauseMode();
                        _state = E_RUNNER_STATE.pause;
                        string outErrors;
                        if (!_main.Compiler.UpdateAllRules(out outErrors))
                        {
                            SystemUtil.InvokeIfRequired(_main,
                                () => UIUtil.ShowWarningDialog(_main, outErrors, lng_rule_warning)
                            );
                        }
                        _main.Compiler.ShowVarWatcher(_main.Window);
                    }
                    else
                    {
                        SetWebRunner_PlayMode();
                    }

                    // Carries the current result through both passes. ProcessModel replaces it,
                    // and the catch blocks add to it. Its final value feeds the error list on the
                    // completed page.
                    CompilerResult outMdlErrors = CompilerResult.Ok();
                    List<ModelInfo> sortedModels = _main.Data.ModelsOrdered();
                    // Collects models whose top-level actions include deferred ones, in first-pass
                    // order, for the second pass.
                    List<ModelInfo> deferredActionding = new List<ModelInfo>();

                    // One progress slot for each model plus one for each model with deferred
                    // actions. For example, 5 models of which 2 have deferred actions give 7
                    // slots: steps 1 to 5 in the first pass and 6 to 7 in the deferred pass.
                    int topMessageMax = sortedModels.Count();
                    int deferredCount = DeferredOperationModelsCount(sortedModels);
                    topMessageMax += deferredCount;

                    // The bar runs from 0 to 100 over topMessageMax slots. ProcessModel later
                    // resizes each slot to the number of actions in its model.
                    PBar = new ProgressManager(0, 100, topMessageMax, nTicksPerSlot: 10, initTopMessage: "", initBottomMessage: "");
                    PBar.ProgressBarChange += PBar_ProgressBarChange;

                    _log.ResetTimer();

                    // With no ordered models nothing can run. The run is marked failed and jumps
                    // to the ending, so the result page and cleanup still happen.
                    if (topMessageMax == 0)
                    {
                        _fail = true;
                        outMdlErrors = CompilerResult.Fail("", "No model actions exist.", null);
                        _log.AddError(outMdlErrors.ToString());
                        goto ending;
                    }

                    // At tier 0, and without a license (tier -1), every action of every model is
                    // checked against the license before anything runs. One unlicensed action fails
                    // the whole run before any model is touched.
                    if (_main.TierLevel0Based <= 0)
                    {
                        outMdlErrors = CheckForPriviledgedActions();
                        if (outMdlErrors.Failed)
                        {
                            _fail = true;
                            _log.AddError(outMdlErrors.ToString());
                            goto ending;
                        }
                    }

                    // Shared by both passes, so the deferred pass continues the step numbering
                    // where the first pass stopped.
                    int topMessageStep = 0;

                    foreach (ModelInfo model in sortedModels)
                    {
                        topMessageStep++;

                        var topMsg = CreateTopMessage(topMessageStep, topMessageMax, model.Name);
                        var botMsg = lng_evaluating_rules;
                        // The first model moves to the first slot and every later model advances
                        // one slot, keeping the step text in line with the bar.
                        if (topMessageStep > 1)
                            PBar.MoveNextSlot(topMsg, botMsg);
                        else
                            PBar.MoveToFirstSlot(topMsg, botMsg);

                        // Checkpoint before each model: a pause waits here, and an abort leaves
                        // the loop with _abort still set for the ending.
                        if (!_PlayPauseAbortStateMachine())
                        {
                            break;
                        }

                        // Text and link used when an exception escapes ProcessModel, so the error
                        // points at this model.
                        var exrMsg = "ModelException [" + model.Name + "]";
                        var exrLink = model.LinkID();

                        // When user interaction is locked, Solid Edge input is disabled while the
                        // model is processed. It is enabled again after the loop, at the ending,
                        // and while a checkpoint waits.
                        if (_main.Settings.LockUserInteraction) _main.SEApp.DisableUserInteraction();

                        try
                        {
                            try
                            {
                                bool hasDeferredOperations = false;
                                // Screen updates are suspended only in play mode, so a paused or
                                // stepping user sees each change. The finally block always enables
                                // them again.
                                if (_state == E_RUNNER_STATE.play) _main.SEApp.DisableUpdate();
                                // First pass: deferred actions are removed from this model's list
                                // and only reported through hasDeferredOperations.
                                outMdlErrors = ProcessModel(model, false, out hasDeferredOperations);
                                if (outMdlErrors.Failed)
                                {
                                    _log.AddError(outMdlErrors.ToString());
                                    _fail = true;
                                    break;
                                }

                                if (hasDeferredOperations)
                                {
                                    deferredActionding.Add(model);
                                }

                                // An action can set exit flags on the context that ProcessModel
                                // published. An exit-process request stops the remaining models
                                // without marking a failure. An exit-restart request also records
                                // that the restart page should be shown.
                                if (_main.RunnerContext != null)
                                {
                                    if (_main.RunnerContext.ExitProcessPending)
                                    {
                                        break;
                                    }

                                    if (_main.RunnerContext.ExitRestartPending)
                                    {
                                        _exitRestartPending = true;
                                        break;
                                    }
                                }
                            }
                            catch (Exception ex)
                            {
                                // Argument and application exceptions are reported with their
                                // message only. Any other exception also writes its stack trace to
                                // the log and points the UI message to the log. The failure check
                                // after the finally block then stops the loop.
                                switch (ex)
                                {
                                    case ArgumentException argex:
                                    {
                                        outMdlErrors.AddError(exrMsg, argex.Message, exrLink);
                                        _log.AddError(exrMsg + ": " + argex.Message);
                                        break;
                                    }
                                    case ApplicationException appex:
                                    {
                                        outMdlErrors.AddError(exrMsg, appex.Message, exrLink);
                                        _log.AddError(exrMsg + ": " + appex.Message);
                                        break;
                                    }
                                    default:
                                    {
                                        outMdlErrors.AddError(exrMsg, ex.Message + "<br>" + lng_log_see_details, exrLink);
                                        _log.AddError(exrMsg + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace);
                                        break;
                                    }
                                }

                            }
                        }
                        finally
                        {
                            // Runs even after an exception. It notes in the log when Solid Edge is
                            // in delayed compute, then always re-enables updates.
                            if (_main.SEApp.IsDelayCompute())
                            {
                                _log.Add(lng_log_rest_delay_update);
                            }
                            _main.SEApp.EnableUpdate();
                        }

                        if (outMdlErrors.Failed)
                        {
                            _fail = true;
                            break;
                        }

                        // Lets Solid Edge and the message queue catch up between models.
                        _SolidEdgeDoIdle();
                    }

                    if (_main.Settings.LockUserInteraction) _main.SEApp.EnableUserInteraction();

                    // Clean first passes end with a full update of the main assembly through the
                    // $MAINASMKEY$ key. Worker mode skips this step. A failed update marks the run
                    // failed, which also skips the deferred pass.
                    if (!_fail && !_abort && !_main.IsWorkerMode)
                    {
                        var updateModelDesc = string.Format(lng_log_update_model, _main.AsmDoc.Name);
                        PBar.SetMessage(null, "Final assembly model update...");
                        _log.AddWarning(updateModelDesc + " - " + lng_log_full_recompute);
                        string msg;
                        if (!SolidEdgeActions.UpdateModel(_main.KeyContext, "$MAINASMKEY$", out msg))
                        {
                            outMdlErrors.AddError(updateModelDesc, msg, "");
                            _log.AddError(updateModelDesc + ": " + msg);
                            _fail = true;
                        }

                        // Returns true when dirty documents were updated, and that is only logged
                        // as a warning.
                        if (SolidEdgeUtil.UpdateAllDirtyDocuments(_main.KeyContext))
                        {
                            _log.AddWarning(updateModelDesc + " - Dirty documents updated.");
                        }
                    }

                    // The deferred pass runs only when the first pass and the final update neither
                    // failed nor were aborted.
                    if (!_fail && !_abort)
                    {
                        if (deferredActionding.Count > 0)
                        {
                            // The flag from ProcessModel is ignored here, because in the final
                            // stage it only runs deferred actions.
                            bool dummy = false;

                            _log.Add(@"Starting deferred operations...");

                            // Reorders in place so that assemblies run after parts and the main
                            // assembly runs last.
                            ReorderDeferredOperations(deferredActionding);

                            if (_main.Settings.LockUserInteraction) _main.SEApp.DisableUserInteraction();

                            foreach (ModelInfo model in deferredActionding)
                            {
                                topMessageStep++;

                                var topMsg = CreateTopMessage(topMessageStep, topMessageMax, model.Name);
                                var botMsg = "Executing deferred operations...";
                                var exrMsg = "DeferredOperationException [" + model.Name + "]";
                                var exrLink = model.LinkID();
                                // Always advances, because the first pass has already used at
                                // least one slot.
                                PBar.MoveNextSlot(topMsg, botMsg);
                                if (!_PlayPauseAbortStateMachine())
                                {
                                    break;
                                }
                                try
                                {
                                    // Final stage: only the deferred top-level actions of this
                                    // model run. This pass does not call DisableUpdate, so Solid
                                    // Edge keeps updating the screen.
                                    outMdlErrors = ProcessModel(model, true, out dummy);
                                    if (outMdlErrors.Failed)
                                    {
                                        _log.AddError(outMdlErrors.ToString());
                                        _fail = true;
                                        break;
                                    }
                                }
                                catch (Exception ex)
                                {
                                    // Every exception here is reported the same way, with the
                                    // stack trace in the log and a pointer to the log in the UI
                                    // message.
                                    outMdlErrors.AddError(exrMsg, ex.Message + "<br>" + lng_log_see_details, exrLink);
                                    _log.AddError(exrMsg + ": " + ex.Message + System.Environment.NewLine + ex.StackTrace);
                                }

                                if (outMdlErrors.Failed)
                                {
                                    _fail = true;
                                    break;
                                }

                                _SolidEdgeDoIdle();

                            }
                        }
                    }

                    // Reached after the normal passes or by a jump from the early failure checks.
                    // Everything below runs in all of those cases.
                    ending:

                    if (_main.Settings.LockUserInteraction) _main.SEApp.EnableUserInteraction();
                    _SolidEdgeDoIdle();
                    SolidEdgeActions.StartCommand(_main.SEApp, 11292);

                    // Clears the model context before the result is shown. The finally block
                    // clears it again in case an exception skips this point.
                    _main.SetRunnerContext(null);

                    // The run is marked stopped before the result is built, so IsRunning is
                    // already false for anyone reacting to the result page.
                    _state = E_RUNNER_STATE.stop;
                    bool success = true;

                    string htmlErrors = "";
                    string thumbnailPNG = "";

                    // Abort wins over failure: an aborted run reports only "aborted by user", even
                    // if model errors were also collected.
                    if (_abort)
                    {
                        success = false;
                        htmlErrors = "<br/>" +
                              "<div class=\"row\"><ul>" +
                              "<li>" + lng_aborted_byuser + "</li>" +
                              "</ul></div><br/>";
                        _log.AddError(lng_aborted_byuser);
                        _LastErrors = CompilerResult.Fail("", lng_aborted_byuser, null);
                    }
                    else if (_fail)
                    {
                        success = false;
                        htmlErrors = HtmlInputManager.CreateHtmlCompilerErrors(outMdlErrors, "");
                        _log.AddError(lng_config_failed);
                        _LastErrors = outMdlErrors;
                    }
                    else
                    {
                        // The assembly thumbnail for the completed page is made only with UI and
                        // when no restart page will replace it.
                        if (!_noui && !_exitRestartPending)
                        {
                            thumbnailPNG = SolidEdgeUtil.GetBase64AssemblyThumbnailImage(_main.SEApp, _main.AsmDoc, true, false, _main.Settings.IsDarkTheme);
                        }
                        _log.Add(lng_config_completed);
                    }

                    string c_OrF = success ? lng_config_completed : lng_config_failed;

                    PBar.MoveToEnd(null, "<b>" + c_OrF + "</b>");
                    if (!_noui)
                    {
                        // On success, a requested restart or a sub-configuration goes to the
                        // restart page and puts the result text in the status bar. Every other
                        // case shows the completed page.
                        if ((_exitRestartPending || _main.IsSubConfig) && !_fail && !_abort)
                        {
                            _main.SwitchToPlayerPage("RESTART_PAGE");
                            _main.SEApp.StatusBar = outMdlErrors.ToStringUI();
                            _main.SEApp.DoIdle();
                        }
                        else
                        {
                            _browser.NavigateToFile(pCompleted);
                            // Lets the completed page know whether the license is below Standard,
                            // which is the level the Pack & Go command checks.
                            bool isStdLicense = _main.LicenseLessTo(AILicenseManager.ELicenseType.standard);
                            _browser.SetupHtmlCompleted(c_OrF, htmlErrors, thumbnailPNG, lng_web_btn_restart,
                                lng_web_btn_log, lng_web_btn_packandgo, isStdLicense);
                            if (_main.CurrentPageKey != "PAGE_PLAYER") _main.SwitchToPlayerPage("SHOW_RUNNER_RESULT");
                        }
                    }

                    // A draft model flagged as the main assembly drawing is pointed at the current
                    // assembly file with its extension changed to dft. For example, Top.asm gives
                    // Top.dft with the name Top.dft. An error is ignored for that draft only.
                    _main.Data.DraftModels.ForEach(dftMod =>
                    {
                        if (dftMod.IsMainAssemblyDrawing())
                        {
                            try
                            {
                                var f = _main.AsmFile;
                                if (!string.IsNullOrEmpty(f))
                                {
                                    dftMod.SetModelFile(PathUtil.ChangeExt(f, "dft"));
                                    dftMod.SetModelName(System.IO.Path.GetFileName(dftMod.File));
                                }
                            }
                            catch { }
                        }
                    });

                }
                catch (ThreadAbortException) { }
                catch (Exception ex)
                {
                    // Any other exception ends the run. It is stored for LastException, marks the
                    // run failed and stopped, and is shown on the UI thread unless no-UI mode is
                    // on. A ThreadAbortException is ignored silently, but the finally block still
                    // runs.
                    _LastException = ex;
                    _fail = true;
                    _state = E_RUNNER_STATE.stop;
                    if (!_noui)
                    {
                        SystemUtil.InvokeIfRequired(_main, () => UIUtil.ShowExceptionDialog(_main, ex)
                        );
                    }
                }
            }
            finally
            {
                // Revoked on the same thread that registered it, and also when the run threw.
                OleMessageFilter.Revoke();
                _main.LockToolbar(false, false);
                _main.SetRunnerContext(null);
                // The runner unregisters itself from the edge bar control, but its browser
                // subscription stays until Dispose.
                _main.SetCurrentRunner(null);
            }
        }


        /// <summary>
        /// Pumps the Windows Forms message queue and lets Solid Edge do its idle processing, with 1
        /// ms sleeps around the calls to yield the thread. Any error is swallowed, so this never
        /// ends a run.
        /// </summary>
        private void _SolidEdgeDoIdle()
        {
            try
            {
                System.Threading.Thread.Sleep(1);
                System.Windows.Forms.Application.DoEvents();
                _main.SEApp.DoIdle();
                System.Threading.Thread.Sleep(1);
            }
            catch { }
        }

        /// <summary>
        /// Checkpoint used before each model and each executed action. It returns false once an
        /// abort is requested. Outside play it re-enables user interaction and polls every 200 ms
        /// until Step or abort, and it then consumes _step. Example: while paused, Step sets _step,
        /// the loop exits, _step is cleared, one action runs, and the next checkpoint waits again.
        /// </summary>
        private bool _PlayPauseAbortStateMachine()
        {
            if (_abort) return false;

            if (_state != ExpressRunner.E_RUNNER_STATE.play)
            {
                if (_main.Settings.LockUserInteraction) _main.SEApp.EnableUserInteraction();
                while (!_abort)
                {
                    if (_step)
                    {
                        break;
                    }
                    System.Threading.Thread.Sleep(200);
                    System.Windows.Forms.Application.DoEvents();
                }
            }

            // Checked again because the wait loop ends on abort as well as on step.
            if (_abort) return false;

            // In play mode this also clears a _step left over from PLAY or a declined ABORT, so a
            // later pause really waits.
            if (_step)
            {
                _step = false;
            }

            return true;
        }

        /// <summary>
        /// Routes through the string overload and the same handler as the web page buttons. The
        /// enum names are the command strings.
        /// </summary>
        public void SetCommand(E_RUNNER_COMMAND cmd)
        {
            this.SetCommand(cmd.ToString());
        }

        /// <summary>
        /// The handler receives a null sender, which none of its cases use.
        /// </summary>
        public void SetCommand(string cmd)
        {
            Browser_Button(null, new WebBrowserButtonEventArgs(cmd));
        }

        /// <summary>
        /// Called on the worker thread for each progress change and passes the texts and value to
        /// the web page. A browser error is shown as a dialog instead of reaching the run.
        /// </summary>
        void PBar_ProgressBarChange(object sender, ProgressBarChangeEventArgs e)
        {
            try
            {
                _browser.SetProgress(e.TopMessage, e.BottomMessage, e.ProgressValue);
                System.Threading.Thread.Sleep(1);
            }
            catch (System.Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Runs on the thread that raises the browser event or calls SetCommand, while the worker
        /// is running. It only changes flags that take effect at the worker's next checkpoint, and
        /// never interrupts an action in progress. Unknown strings are ignored.
        /// </summary>
        void Browser_Button(object sender, WebBrowserButtonEventArgs e)
        {
            try
            {
                switch (e.Button)
                {
                    // Immediate abort without a confirmation dialog.
                    case "STOP":
                        _state = E_RUNNER_STATE.stop;
                        _abort = true;
                        break;
                    // Ignored if an abort is already under way. The run is paused while the
                    // confirmation dialog is open, so the worker stops at its next checkpoint. Yes
                    // aborts and disables the runner buttons. No resumes play and sets _step to
                    // release the wait, even if the run was paused before the dialog.
                    case "ABORT":
                        if (_abort) return;
                        _state = E_RUNNER_STATE.pause;
                        var res = UIUtil.ShowYesNoConfirmDialog(_main, lng_abort_execution, "");
                        if (res == System.Windows.Forms.DialogResult.Yes)
                        {
                            _abort = true;
                            _state = E_RUNNER_STATE.stop;
                            SetWebRunner_DisableMode();
                            return;
                        }
                        _state = E_RUNNER_STATE.play;
                        _step = true;
                        break;
                    // Takes effect at the next checkpoint, so the current action finishes first.
                    case "PAUSE":
                        _state = E_RUNNER_STATE.pause;
                        SetWebRunner_PauseMode();
                        break;
                    // Setting _step releases a checkpoint that is already waiting. Without it, the
                    // wait would continue until the next abort or step.
                    case "PLAY":
                        _state = E_RUNNER_STATE.play;
                        _step = true;
                        SetWebRunner_PlayMode();
                        break;
                    // Leaves the state as it is, so in pause exactly one checkpoint passes.
                    case "STEP":
                        _step = true;
                        break;
                    case "RESTART":
                        // The page reload is marshaled to the UI thread.
                        SystemUtil.InvokeIfRequired(_main, () => _main.CurrentPage.OnReloadPage());
                        break;
                    case "LOG":
                        // Always the same temp file name, so each LOG click overwrites the
                        // previous copy.
                        var path = System.IO.Path.Combine(System.IO.Path.GetTempPath(), "$CONF_LOG$.txt");
                        _log.SaveAs(path);

                        // Opened with the program associated with .txt. It waits up to 100 ms for
                        // that program before bringing its window forward, and failures there are
                        // ignored.
                        System.Diagnostics.Process proc = System.Diagnostics.Process.Start(path);
                        if (proc != null)
                        {
                            try
                            {
                                proc.WaitForInputIdle(100);
                                IntPtr h = proc.MainWindowHandle;
                                SetForegroundWindow(h);
                            }
                            catch (Exception) { }
                        }
                        break;
                    case "PACKANDGO":
                        // Below a Standard license, only a warning is shown.
                        if (_main.LicenseLessTo(AILicenseManager.ELicenseType.standard))
                        {
                            UIUtil.ShowLicenseWarning(_main, "Pack&Go action requires at least the 'Standard' license");
                            return;
                        }
                        // Holding Shift or Ctrl opens the assembly folder in Explorer instead of
                        // running Pack & Go.
                        if (KeyboardUtil.IsShiftPressed() || KeyboardUtil.IsCtrlPressed())
                        {
                            SystemUtil.OpenFolderWithExplorer(_main.AsmPath);
                            return;
                        }
                        _main.DoPackAndGo();
                        break;
                }
            }
            catch (System.Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Puts the runner buttons into disabled mode. DoEvents runs first so pending window
        /// messages are handled before the page call.
        /// </summary>
        void SetWebRunner_DisableMode()
        {
            try
            {
                System.Windows.Forms.Application.DoEvents();
                _browser.SetRunner(0);
            }
            catch (System.Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Shows the play-mode button layout. Errors from the browser call are shown in a dialog,
        /// not passed on.
        /// </summary>
        void SetWebRunner_PlayMode()
        {
            try
            {
                System.Windows.Forms.Application.DoEvents();
                _browser.SetRunner(1);
            }
            catch (System.Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }


        /// <summary>
        /// Shows the pause-mode button layout, used at debug start and on PAUSE.
        /// </summary>
        void SetWebRunner_PauseMode()
        {
            try
            {
                System.Windows.Forms.Application.DoEvents();
                _browser.SetRunner(2);
            }
            catch (System.Exception ex)
            {
                UIUtil.ShowExceptionDialog(_main, ex);
            }
        }

        /// <summary>
        /// Checks every action of every ordered model against the current tier, including
        /// suppressed models and actions, and collects all failures instead of stopping at the
        /// first. An empty feature alias means the action itself is not licensed. Otherwise the
        /// message names the unlicensed feature it uses.
        /// </summary>
        private CompilerResult CheckForPriviledgedActions()
        {
            var ret = CompilerResult.Ok();

            var unLicMsg = "Action '{0}' unavailable for this license.";
            var unSuppMsg = "Action '{0}' uses unlicensed feature {1}.";

            var sortedModels = _main.Data.ModelsOrdered();
            foreach (var model in sortedModels)
            {
                foreach (ModelAction action in model.ModelActions)
                {
                    string featAlias;
                    if (!ActionInfoUtil.IsActionLicensed(_main.Actions, action, _main.TierLevel0Based, out featAlias))
                    {
                        var actionDescription = ActionInfoUtil.GetActionMenuName(_main.Actions, action.Type);
                        if (string.IsNullOrEmpty(featAlias))
                        {
                            ret.AddError("MDL=" + model.Name, string.Format(unLicMsg, actionDescription), action.LinkID(model));
                        }
                        else
                        {
                            ret.AddError("MDL=" + model.Name, string.Format(unSuppMsg, actionDescription, featAlias), action.LinkID(model));
                        }
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// Runs one model's actions in order and returns the first failure that is not
        /// error-protected. It skips a suppressed model, publishes a new run context, compiles the
        /// model's rules, and then splits off the deferred actions. In the first pass it runs all
        /// other actions, and in the final stage it runs only the deferred ones. Per action, it
        /// handles suppression, group and loop skipping, checkpoints, breakpoints, run conditions,
        /// model overrides and loop jumps.
        /// </summary>
        private CompilerResult ProcessModel(ModelInfo model, bool finalStage, out bool hasDeferredOperations)
        {
            var ret = CompilerResult.Ok();
            hasDeferredOperations = false;

            // Returns Ok with no deferred actions, so a suppressed model's deferred actions never
            // run either.
            if (model.Suppressed) return ret; // model is supressed - skip

            model.ModelUpdated = false;

            var mdlCtx = new ModelRunContext { CurrentModel = model };

            // Published so the outer loop and the actions can see the exit and skip flags set on
            // this context.
            _main.SetRunnerContext(mdlCtx);

            // A compile failure returns before any action runs and before the document is
            // captured.
            ret = _main.Compiler.CompileForCurrentModel(model);
            if (ret.Failed)
            {
                return ret;
            }

            // Becomes true once any action has executed. The finally block then switches drawing
            // models back to the document that was active before.
            bool switch2Native_Document = false;
            SolidEdgeDocument native_Doc = null;

            try
            {
                List<ModelAction> orderedActions = model.OrderedActions();


                // Example: for actions A, B (deferred) and C, the first pass runs A and C and
                // reports deferred work, and the final stage runs only B.
                List<ModelAction> deferredActions = GetDeferreableOperations(orderedActions, model);
                if (finalStage)
                {
                    orderedActions = deferredActions;
                }
                else
                {
                    deferredActions.ForEach(op => orderedActions.Remove(op));
                    if (deferredActions.Count > 0) hasDeferredOperations = true;
                }

                int modelActionCount = orderedActions.Count;
                // One tick per action plus one. For example, 4 actions give a slot of 5 ticks.
                PBar.SetSlotSize(modelActionCount + 1);

                mdlCtx.ModelActions = orderedActions;
                mdlCtx.CurrentActionIndex = 0;

                // Captured before any action runs, so the finally block can return to it.
                native_Doc = SolidEdgeActions.GetActiveDocument(_main.SEApp, true);

                // The loop index can be rewritten by a loop jump further down, so the iteration is
                // not strictly forward.
                for (int i = 0; i < orderedActions.Count; i++)
                {
                    string mdlActionDesc;
                    string botMsg;
                    var mdlAction = orderedActions[i];
                    mdlCtx.CurrentActionIndex = i;

                    // After an exit request, the remaining actions are skipped with continue
                    // instead of break. The index still advances and the finally block still runs.
                    if (mdlCtx.ExitModelPending || mdlCtx.ExitProcessPending || mdlCtx.ExitRestartPending)
                    {
                        continue;
                    }

                    // The first description shows the action's expression cut to 12 characters in
                    // angle brackets. msgAction later replaces this with the evaluated value.
                    mdlActionDesc = ActionInfoUtil.
                        GetShortDescription(_main.Actions, mdlAction, "", "<" + SafeUtil.TrimWithEllipsis(mdlAction.Expression, 12) + ">");

                    var mdlActionLinkID = mdlAction.LinkID(model);

                    // Tags the log entries that follow with this model, action id and indent.
                    _log.SetScope(model.Name, mdlAction.RuleActionId(), mdlAction.Indent);

                    botMsg = CreateBottomMessage(i + 1, modelActionCount, mdlActionDesc);
                    // The tick moves before the suppression and skip checks, so skipped actions
                    // still advance the bar.
                    PBar.MoveNextTick(null, botMsg);

                    // Cleared before each action, so no cached rule result carries over from the
                    // previous action.
                    _main.Compiler.Runtime.ClearCachedRules();

                    // Passed to the action so it can report its evaluated expression. The assembly
                    // path is shortened to [asmpath] first, then doubled backslashes are
                    // collapsed. For example, with AsmPath C:\Jobs, C:\Jobs\part.par is shown as
                    // [asmpath]\part.par.
                    Action<string> msgAction = (exprValue) =>
                    {
                        mdlActionDesc = ActionInfoUtil.
                                GetShortDescription(_main.Actions, mdlAction, "", exprValue);

                        mdlActionDesc = mdlActionDesc.Replace(_main.AsmPath, "[asmpath]");
                        mdlActionDesc = mdlActionDesc.Replace(@"\\", @"\");

                        botMsg = CreateBottomMessage(i + 1, modelActionCount, mdlActionDesc);
                        PBar.SetMessage(null, botMsg);
                    };

                    // Checked before the group and loop skips, so a suppressed action is logged
                    // even inside a skipped block.
                    if (mdlAction.Suppressed)
                    {
                        _log.Add(string.Format(lng_log_suppressed, mdlActionDesc));
                        continue;
                    }

                    // While a group is being skipped, every action is passed over until a
                    // codegroupend with an indent at or below the recorded level. That end action
                    // is skipped too. For example, with level 1, an end at indent 2 belongs to a
                    // nested group and does not stop the skip.
                    if (mdlCtx.GroupSkipPending)
                    {
                        if (mdlAction.Type == ModelAction.EActionType.codegroupend)
                        {
                            if (mdlAction.Indent <= mdlCtx.GroupSkipScopeLevel)
                            {
                                mdlCtx.GroupSkipPending = false;
                                mdlCtx.GroupSkipScopeLevel = 0;
                            }
                        }
                        continue;
                    }

                    // Works the same way as the group skip, but ends at a codeloopnext with an
                    // indent at or below the recorded loop level.
                    if (mdlCtx.LoopSkipPending)
                    {
                        if (mdlAction.Type == ModelAction.EActionType.codeloopnext)
                        {
                            if (mdlAction.Indent <= mdlCtx.LoopSkipScopeLevel)
                            {
                                mdlCtx.LoopSkipPending = false;
                                mdlCtx.LoopSkipScopeLevel = 0;
                            }
                        }
                        continue;
                    }

                    // Per-action checkpoint for pause, step and abort. On abort the loop ends with
                    // ret still Ok, and the caller sees the abort through _abort.
                    if (!_PlayPauseAbortStateMachine())
                    {
                        break;
                    }

                    // A breakpoint switches the rest of the run into debug mode. It relocks the
                    // toolbar for debugging and raises DebuggerAttach. Because _debug stays true,
                    // every later action also raises DebuggerStep.
                    if (mdlAction.Breakpointed)
                    {
                        _debug = true;
                        _main.LockToolbar(false, true);
                        OnDebuggerAttach(new DebuggerStepEventArgs(model, mdlAction));
                    }
                    if (_debug)
                    {
                        OnDebuggerStep(new DebuggerStepEventArgs(model, mdlAction));
                        _main.Compiler.UpdateVarWatcher();
                    }

                    // An evaluation error fails the action, which error protection can still
                    // absorb. False logs the condition and skips the action, and true logs it and
                    // lets the action run.
                    if (mdlAction.Conditioned)
                    {
                        bool flag_runCondition;
                        // Eval model spec condition
                        string errorRunCondition;
                        flag_runCondition = _main.Compiler.Runtime.EvalAsBool(mdlAction.RunCondition, out errorRunCondition);
                        if (!string.IsNullOrEmpty(errorRunCondition))
                        {
                            ret = CompilerResult.Fail(string.Format(lng_log_run_cond, mdlAction.RunCondition), errorRunCondition, mdlActionLinkID);
                        }
                        else
                        {
                            if (!flag_runCondition)
                            {
                                _log.Add(string.Format(lng_log_run_cond_false, mdlAction.RunCondition, mdlActionDesc));
                                continue;
                            }
                            _log.Add(string.Format(lng_log_run_cond_true, mdlAction.RunCondition));
                        }
                    }

                    if (!ret.Failed)
                    {
                        string runActionMessage = "";
                        // The implementation is looked up by action type. A missing one returns a
                        // failure at once, without the error-protection check.
                        IRuleAction ruleAction = _main.Actions.Get(mdlAction.Type);
                        if (ruleAction == null)
                        {
                            ret = Action_Unimplemented(model, mdlAction);
                            return ret;
                        }

                        // ModelOverride support (runs the action on another model)
                        var assignedModel = model;
                        // The override expression must give either a string path to an occurrence
                        // in the main assembly or a ModelType structure with a non-empty Key. The
                        // resulting model is compiled and used only for this action. The original
                        // model is then restored and compiled again.
                        if (mdlAction.UseModelOverride)
                        {
                            var varName = string.Empty;
                            ModelInfo overrideModel = null;
                            FMValue overrideValue;
                            string overrideError;
                            overrideValue = _main.Compiler.Runtime.EvalExpression(mdlAction.ModelOverrideExp, null, out overrideError);
                            if (!string.IsNullOrEmpty(overrideError))
                            {
                                ret = CompilerResult.Fail(string.Format(lng_log_model_override_exp, mdlAction.ModelOverrideExp), overrideError, mdlActionLinkID);
                            }
                            else if (overrideValue.IsStringType)
                            {
                                var modelPath = overrideValue.ToString();
                                SubOccurrence subOccurrence;
                                var occurrence = SolidEdgeUtil.LocateOccurrence(_main.AsmDoc, modelPath, true, out subOccurrence);
                                if (occurrence == null)
                                {
                                    ret = CompilerResult.Fail("Cannot find model override by name: " + modelPath, overrideError, mdlActionLinkID);
                                }
                                else
                                {
                                    overrideModel = ModelInfoUtil.CreateModelInfoFromOccurrence(occurrence, subOccurrence);
                                }
                            }
                            else if (!ExpressCompiler.IsModelTypeStructure(overrideValue))
                            {
                                varName = "Must be a name or a valid ModelType structure";
                                ret = CompilerResult.Fail(string.Format(lng_log_model_override_exp, varName + ": " + mdlAction.ModelOverrideExp), overrideError, mdlActionLinkID);
                            }
                            else
                            {
                                var overrideModelFile = ExpressCompiler.GetModelFile(overrideValue);
                                var overrideModelName = ExpressCompiler.GetModelName(overrideValue);
                                var overrideRefkey = ExpressCompiler.GetModelRefKey(overrideValue);

                                if (string.IsNullOrEmpty(overrideRefkey))
                                {
                                    varName = "Must contain a valid 'Key' field";
                                    ret = CompilerResult.Fail(string.Format(lng_log_model_override_exp, varName + ": " + mdlAction.ModelOverrideExp), overrideError, mdlActionLinkID);
                                }
                                else
                                {
                                    overrideModel = ModelInfoUtil.CreateModelInfoFromData(overrideModelFile, overrideModelName, overrideRefkey);
                                }
                            }

                            if (!ret.Failed)
                            {
                                ret = _main.Compiler.CompileForModelOverride(overrideModel);
                                if (!ret.Failed)
                                {
                                    // The model is swapped only when both the override lookup and
                                    // its compile succeeded.
                                    model = overrideModel;
                                }
                            }
                        }

                        if (!ret.Failed)
                        {
                            // Any message the action returns is logged as a warning. The result is
                            // tied to the action's link, so errors point to the action that caused
                            // them.
                            ret = ruleAction.ExecuteAction(model, mdlAction, mdlCtx, _log, msgAction, out runActionMessage);
                            if (!string.IsNullOrEmpty(runActionMessage))
                            {
                                _log.AddWarning(runActionMessage);
                            }

                            ret.SetLink(mdlActionLinkID, true);

                            switch2Native_Document = true;

                            _main.Compiler.UpdateVarWatcher();

                            // Restores the original model and compiles it again for the following
                            // actions. The result of that compile is not checked.
                            if (mdlAction.UseModelOverride)
                            {
                                model = assignedModel;
                                _main.Compiler.CompileForModelOverride(model);
                            }
                        }
                    }

                    // An error-protected action logs the failure and continues with an Ok result.
                    // Any other failure returns at once, leaving the model's remaining actions
                    // unrun, and the finally block still restores the document.
                    if (ret.Failed)
                    {
                        SolidEdgeAddIn.LogDebug(ret.ToString(), 1);
                        if (mdlAction.ErrorProtected)
                        {
                            // This action has been marked as error protected
                            // Simple log the error and ignore it
                            _log.AddError(ret.ToString());
                            _log.AddWarning(@"Action was error protected... execution resumed.");
                            ret = CompilerResult.Ok();
                        }
                        else
                        {
                            return ret;
                        }
                    }

                    // A loop-next action asks to jump back. The index is set to LoopActionStartIdx
                    // from the top of the loop stack, and the for statement's increment then
                    // resumes at the action after it. For example, a start index of 3 continues at
                    // action 4. The progress tick is moved back to match.
                    if (mdlCtx.LoopNextJumpPending)
                    {
                        var ctx = mdlCtx.LoopStack.Peek();
                        i = ctx.LoopActionStartIdx;
                        mdlCtx.LoopNextJumpPending = false;
                        PBar.SetNextTick(i);
                    }


                }
            }
            finally
            {
                // Only drawing models are switched back, and only when at least one action
                // executed.
                if (switch2Native_Document)
                {
                    if (model.IsDrawingModel())
                    {
                        SolidEdgeActions.SwitchToDoc(native_Doc);
                    }
                }
            }
            return ret;
        }

        /// <summary>
        /// A translated format with broken placeholders would throw, so the exception falls back to
        /// the built-in English format. For example, step 2 of 7 for model Frame gives "Step 2 of
        /// 7&lt;br&gt;Model [Frame]".
        /// </summary>
        private string CreateTopMessage(int step, int stepMax, string model)
        {
            const string FORMAT = "Step {1} of {2}<br>Model [{0}]";

            try
            {
                return string.Format(this.lng_current_step, model, step.ToString(), stepMax.ToString());
            }
            catch (Exception exx)
            {
            }
            return string.Format(FORMAT, model, step.ToString(), stepMax.ToString());
        }

        /// <summary>
        /// Uses the same fallback as CreateTopMessage. For example, rule 3 of 10 gives "Rule 3 of
        /// 10&lt;br&gt;" followed by the description.
        /// </summary>
        private string CreateBottomMessage(int rule, int ruleMax, string message)
        {
            const string FORMAT = "Rule {1} of {2}<br>{0}";

            try
            {
                return string.Format(this.lng_current_rule, message, rule.ToString(), ruleMax.ToString());
            }
            catch (Exception)
            {
            }

            return string.Format(FORMAT, message, rule.ToString(), ruleMax.ToString());
        }

        /// <summary>
        /// Builds a failure whose path reads like "Type[ModelName]" and links it to the action.
        /// </summary>
        private CompilerResult Action_Unimplemented(ModelInfo model, ModelAction mdlAction)
        {
            var pth = mdlAction.Type.ToString() + "[" + model.Name + "]";
            var ret = CompilerResult.Fail(pth, "This action rule is unimplemented.", mdlAction.LinkID(model));
            return ret;
        }

        /// <summary>
        /// Counts the models with at least one deferrable top-level action. The count only adds
        /// slots to the progress bar.
        /// </summary>
        private int DeferredOperationModelsCount(List<ModelInfo> models)
        {
            int ret = 0;

            foreach (ModelInfo model in models)
            {
                if (HasDeferredOperations(model)) ret++;
            }

            return ret;
        }

        private bool HasDeferredOperations(ModelInfo model)
        {
            List<ModelAction> actions = GetDeferreableOperations(model.ModelActions, model);
            return (actions.Count > 0);
        }

        /// <summary>
        /// Keeps the original action order and only looks at indent-0 actions, so actions nested in
        /// groups or loops are never deferred. For the main assembly, draftupdate and quicksheet
        /// are always deferred. Every other action is deferred only when its Deferred flag is set.
        /// </summary>
        private List<ModelAction> GetDeferreableOperations(List<ModelAction> actions, ModelInfo model)
        {
            bool isMainAsm = model.IsMainAssemblyRefKey();
            bool isDwg = model.IsDrawingModel();
            var ret = new List<ModelAction>();

            foreach (ModelAction op in actions)
            {
                if (op.Indent > 0)
                {
                    continue;
                }

                if (isMainAsm)
                {
                    switch (op.Type)
                    {
                        case ModelAction.EActionType.draftupdate:
                        case ModelAction.EActionType.quicksheet:
                            ret.Add(op);
                            continue;
                    }
                }

                if (op.Deferred)
                {
                    ret.Add(op);
                }
            }

            return ret;
        }

        /// <summary>
        /// Reorders the list in place: other models keep their order first, then assemblies in
        /// their original order, and the main assembly last. For example, with A1 and Main both
        /// assemblies, [P1, A1, Main, P2] becomes [P1, P2, A1, Main].
        /// </summary>
        private void ReorderDeferredOperations(List<ModelInfo> DeferredModels)
        {
            var assemblyModels = DeferredModels.Where(mdl => mdl.IsAssemblyModel()).ToList();
            var mainAssemblyModel = DeferredModels.FirstOrDefault(mdl => mdl.IsMainAssemblyRefKey());

            assemblyModels.ForEach(assy =>
            {
                DeferredModels.Remove(assy);
                DeferredModels.Add(assy);
            });

            if (mainAssemblyModel != null)
            {
                DeferredModels.Remove(mainAssemblyModel);
                DeferredModels.Add(mainAssemblyModel);
            }


        }

        #region IDisposable Members

        /// <summary>
        /// Only removes the browser button handler. It does not stop a running worker, and errors
        /// while unsubscribing are ignored.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (_browser != null) _browser.Button -= Browser_Button;
            }
            catch (Exception ex)
            {
            }
        }
        #endregion


    }
}
