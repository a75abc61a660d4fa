/*
 * Drives a WinForms WebView2 control through IWebBrowserProxy. The constructor starts environment
 * creation in the background. When core initialization completes, the handler exposes a
 * JavaScriptReceiverProxy to page script as "addin" and maps the host "localhost" to the web
 * target folder. Most public methods record a page state and return at once, leaving the work to
 * async workers. Those workers poll the initialization or navigation flags on the thread pool,
 * then call named JavaScript functions through SafeExecuteScriptAsync, which marshals onto the
 * control's UI thread. Form field state lives in the receiver proxy's dictionary, read through
 * FormState(). A page that defines those functions must be loaded before the form, runner or
 * completed setups are called.
 */
using Microsoft.Web.WebView2.Core;
using Microsoft.Web.WebView2.WinForms;
using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.Diagnostics;
using System.Drawing;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading;
using System.Threading.Tasks;
using System.Windows.Forms;
using System.Xml.Linq;

namespace GardeFen.DesignConfigAddin.Web
{
    public class WebBrowserProxyEdge : IWebBrowserProxy, IDisposable
    {
        private readonly WebView2 _webView;
        private readonly JavaScriptReceiverProxy _javaScriptReceiverProxy;
        /// <summary>
        /// Set only by the CoreWebView2 initialization handler. Every script call waits on it, for
        /// up to _timeout polls.
        /// </summary>
        private bool _webViewInitialized = false;
        /// <summary>
        /// Set when environment creation or EnsureCoreWebView2Async throws. WaitWebViewInitialized
        /// then returns false without polling.
        /// </summary>
        private bool _webViewInitializingException = false;
        /// <summary>
        /// Cleared just before each navigation starts and set by a successful NavigationCompleted
        /// event. NavigationCompletedAsync polls it.
        /// </summary>
        private bool _navigationCompleted = false;
        private E_PAGESTATE _PageState;

        public event EventHandler<WebBrowserSubmitEventArgs> Submit;
        protected virtual void OnSubmit(WebBrowserSubmitEventArgs e)
        {
            Submit?.Invoke(this, e);
        }

        public event EventHandler<WebBrowserChangeEventArgs> Change;
        protected virtual void OnChange(WebBrowserChangeEventArgs e)
        {
            Change?.Invoke(this, e);
        }

        public event EventHandler<WebBrowserButtonEventArgs> Button;
        protected virtual void OnButton(WebBrowserButtonEventArgs e)
        {
            Button?.Invoke(this, e);
        }

        public event EventHandler<WebBrowserResourceEventArgs> Resource;
        protected virtual void OnResource(WebBrowserResourceEventArgs e)
        {
            Resource?.Invoke(this, e);
        }

        /// <summary>
        /// The lock covers only reading the dictionary reference that FormState() returns.
        /// </summary>
        public object _syncobject = new object();

        /// <summary>
        /// The receiver proxy gets these wrapper actions, so calls from page script are raised as
        /// this object's events with this instance as sender. _InitWebViewAsync is async void, so
        /// the constructor returns before WebView2 is ready.
        /// </summary>
        public WebBrowserProxyEdge(WebView2 webBrowser)
        {
            _webView = webBrowser;

            Action<WebBrowserSubmitEventArgs> _handleSubmit = (WebBrowserSubmitEventArgs arg) => { OnSubmit(arg); };
            Action<WebBrowserChangeEventArgs> _handleChange = (WebBrowserChangeEventArgs arg) => { OnChange(arg); };
            Action<WebBrowserButtonEventArgs> _handleButton = (WebBrowserButtonEventArgs arg) => { OnButton(arg); };
            _javaScriptReceiverProxy = new JavaScriptReceiverProxy(_handleSubmit, _handleChange, _handleButton);

            _webView.NavigationCompleted += _webView_NavigationCompleted;
            _InitWebViewAsync();
        }

        /// <summary>
        /// Creates the WebView2 environment with its user data folder under LocalApplicationData.
        /// It creates the web target folder first, so the later virtual host mapping points at an
        /// existing directory. All exceptions stay inside this method.
        /// </summary>
        private async void _InitWebViewAsync()
        {
            try
            {
                SystemUtil.Trace("---- InitWebViewAsync START");
                _webViewInitializingException = false;
                _webViewInitialized = false;

                string localAppData = Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData);
                string cacheFolder = Path.Combine(localAppData, "WindowsFormsWebView2");
                string webTargetPath = PathUtil.GetWebTargetPath();
                if (!Directory.Exists(webTargetPath)) Directory.CreateDirectory(webTargetPath);

                var options = new CoreWebView2EnvironmentOptions(@"–incognito ", null, null, false);
                var taskEnvironment = CoreWebView2Environment.CreateAsync(null, cacheFolder, options);
                CoreWebView2Environment environment = await taskEnvironment;

                // Subscribed before EnsureCoreWebView2Async, so the completion event raised during
                // that call reaches the handler.
                _webView.CoreWebView2InitializationCompleted += _webView_CoreWebView2InitializationCompleted;
                await _webView.EnsureCoreWebView2Async(environment);
            }
            catch (Exception ex)
            {
                _webViewInitializingException = true;
                // Messages containing E_ABORT are only traced. Any other failure is shown to the
                // user in an exception dialog.
                if (ex.Message.Contains("E_ABORT"))
                {
                    SystemUtil.Trace("---- InitWebViewAsync E_ABORT");
                }
                else
                {
                    UIUtil.ShowExceptionDialog(null, ex);
                }
            }
            finally
            {
                SystemUtil.Trace("---- InitWebViewAsync END");
            }
        }

        /// <summary>
        /// Skips setup when the control is already disposed, leaving _webViewInitialized false so
        /// waiters time out. The host object and folder mapping let page script call back into the
        /// add-in and load files as http(s)://localhost/... The flag is set last, so waiters resume
        /// only after all settings are applied.
        /// </summary>
        private void _webView_CoreWebView2InitializationCompleted(object sender, CoreWebView2InitializationCompletedEventArgs e)
        {
            if (_webView.IsDisposed) return;
            _webView.CoreWebView2.Settings.AreDefaultContextMenusEnabled = false;
            _webView.CoreWebView2.Settings.IsStatusBarEnabled = false;
            _webView.CoreWebView2.AddHostObjectToScript("addin", _javaScriptReceiverProxy);
            _webView.CoreWebView2.SetVirtualHostNameToFolderMapping("localhost", PathUtil.GetWebTargetPath(), CoreWebView2HostResourceAccessKind.Allow);
            _webViewInitialized = true;
            SystemUtil.Trace("WebView InitializationComplete event");
        }

        /// <summary>
        /// Sets the source to about:blank and marks navigation complete right away, without waiting
        /// for the NavigationCompleted event.
        /// </summary>
        public void InitializeWebPage()
        {
            SystemUtil.Trace($"============ InitializeWebPage");
            _navigationCompleted = false;
            _webView.Source = new Uri("about:blank");
            _navigationCompleted = true;
        }


        #region EMIT_PAGE
        /// <summary>
        /// The page state changes before loading starts. The load is fire-and-forget, so this
        /// returns before the page is shown.
        /// </summary>
        public void EmitWebPageHtml(string html, string resourcepath)
        {
            SystemUtil.Trace($"============ EmitWebPageHtml");
            _PageState = E_PAGESTATE.Report;
            EmitWebPageHtmlAsync(html, resourcepath);
        }

        /// <summary>
        /// Returns quietly if initialization has not finished within the timeout. The flag is
        /// cleared before NavigateToString, so later NavigationCompletedAsync calls wait for this
        /// page rather than the previous one.
        /// </summary>
        private async void EmitWebPageHtmlAsync(string html, string resourcepath)
        {
            try
            {
                if (!await WebViewInitializedAsync()) return;
                _navigationCompleted = false;
                _webView.InvokeIfRequired(() => { 
                    _webView.NavigateToString(html);
                });
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("EmitWebPageHtmlAsync", ex);
            }
        }
        #endregion EMIT_PAGE

        #region SAVE_PAGE
        public void SaveHtmlPage(string playerFile, bool openPage)
        {
            SaveHtmlPageAsync(playerFile, openPage);
        }

        /// <summary>
        /// Waits for initialization and for the current navigation, then serializes the live DOM,
        /// including changes made by script since the load, to the given file.
        /// </summary>
        private async void SaveHtmlPageAsync(string playerFile, bool openPage)
        {
            try
            {
                if (!await WebViewInitializedAsync()) return;

                await NavigationCompletedAsync();

                // ExecuteScriptAsync returns the result as a JSON string literal. For example,
                // "\"<html>…</html>\"" becomes <html>…</html> after unescaping and removing the
                // first and last characters, which are the quotes.
                string html = await SafeExecuteScriptAsync("document.documentElement.outerHTML;");
                html = Regex.Unescape(html);
                html = html.Remove(0, 1);
                html = html.Remove(html.Length - 1, 1);
                File.WriteAllText(playerFile, html, Encoding.UTF8);
                if (openPage) Process.Start(playerFile);
                DoIdle();
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("SaveHtmlPageAsync", ex);
            }
        }
        #endregion SAVE_PAGE


        #region SERIALIZE_PAGE
        /// <summary>
        /// Blocking version of the DOM read. It returns null when initialization threw or did not
        /// finish. The script runs on the UI thread and its Result is awaited there, with the same
        /// quote stripping as SaveHtmlPageAsync.
        /// </summary>
        public string GetWebPageHtml()
        {
            SystemUtil.Trace($"============ EmitWebPageHtml");
            if (!WaitWebViewInitialized()) return null;
            string html = null;
            _webView.InvokeIfRequired(() => {
                var taskhtml = _webView.ExecuteScriptAsync("document.documentElement.outerHTML;");
                html = taskhtml.Result;
                html = Regex.Unescape(html);
                html = html.Remove(0, 1);
                html = html.Remove(html.Length - 1, 1);
            });
            return html;
        }
        #endregion SERIALIZE_PAGE

        #region NAVIGATE_TO_PAGE
        public void NavigateToFile(string htmlFile)
        {
            SystemUtil.Trace($"============ NavigateToFile: {htmlFile}");
            NavigateToFileAsync(htmlFile);
        }

        /// <summary>
        /// Builds the URI from htmlFile. A relative path makes the Uri constructor throw
        /// UriFormatException, which the catch only logs.
        /// </summary>
        private async void NavigateToFileAsync(string htmlFile)
        {
            try
            {
                SystemUtil.Trace($"NavigateToFileAsync START");
                if (!await WebViewInitializedAsync()) return;
                Uri pageUri = new Uri(htmlFile);
                _navigationCompleted = false;
                _webView.InvokeIfRequired(() => { 
                    SystemUtil.Trace("NavigateToFileAsync Setup WebSource");
                    // Reloads when the target equals the current source, otherwise assigns the new
                    // source. Either way the flag cleared above waits for a fresh
                    // NavigationCompleted event.
                    if (pageUri == _webView.Source)
                        _webView.Reload();
                    else
                        _webView.Source = pageUri;
                });
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("NavigateToFileAsync", ex);
            }
            finally
            {
                SystemUtil.Trace($"NavigateToFileAsync END");
            }
        }
        #endregion NAVIGATE_TO_PAGE

        #region FORM_SETUP_PAGE
        public void SetupHtmlForm(string htmlControls, Dictionary<string, WebFormFieldState> formState, string btn_config, string tip_config)
        {
            _PageState = E_PAGESTATE.Player;
            SetupHtmlFormAsync(htmlControls, formState, btn_config, tip_config);
        }

        /// <summary>
        /// The form state reaches the receiver proxy before the initialization wait, so it is
        /// stored even when the method returns early. The order matters: setWebControls builds the
        /// controls that initForm, setupTooltips and the visibility pass then work on.
        /// </summary>
        private async void SetupHtmlFormAsync(string htmlControls, Dictionary<string, WebFormFieldState> formState, string btn_config, string tip_config)
        {
            try
            {
                SystemUtil.Trace($"SetupHtmlFormAsync START");
                _javaScriptReceiverProxy.SetFormState(formState);
                if (!await WebViewInitializedAsync()) return;

                // Serializing the string turns the control markup into one quoted, escaped
                // JavaScript string argument.
                string jsonText = JsonConvert.SerializeObject(htmlControls);
                await ExecuteScriptFunctionAsync("setWebControls", jsonText);

                await InitFormJS( btn_config, tip_config);
                await SetupTooltipsJS();
                await UpdateFieldsVisibilityAsync();
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("SetupHtmlFormAsync", ex);
            }
            finally
            {
                SystemUtil.Trace($"SetupHtmlFormAsync END");
            }
        }
        #endregion FORM_SETUP_PAGE


        #region FORM_FIELDS_REFRESH
        /// <summary>
        /// The returned Task is discarded, and exceptions are logged inside the worker.
        /// </summary>
        public void UpdateFieldsValueAndVisibility()
        {
            UpdateFieldsVisibilityAsync();
        }

        /// <summary>
        /// Pushes to the page only what differs from the cached state, updating the cache before
        /// each script call. The keys are copied to an array so the loop does not enumerate the
        /// live dictionary across awaits.
        /// </summary>
        private async Task UpdateFieldsVisibilityAsync()
        {
            try
            {
                Dictionary<string, WebFormFieldState> formState = FormState();

                await NavigationCompletedAsync();

                foreach (string field in formState.Keys.ToArray())
                {
                    WebFormFieldState fieldState = formState[field];

                    // VISIBILITY
                    bool oldVisibleState = fieldState.Visibile;
                    bool newVisibleState = fieldState.FieldWillBeVisible;
                    if (oldVisibleState != newVisibleState)
                    {
                        fieldState.Visibile = newVisibleState;
                        await SetFieldVisibleJS(field, newVisibleState);
                    }

                    // VALUE VISIBILITY
                    if (fieldState.FieldWillBeVisible)
                    {
                        // A value missing from NewValueVisibile keeps its old visibility. For
                        // example, ValueVisibile["A"]=true with NewValueVisibile["A"]=false sends
                        // setValueVisible('f','A',false) and stores false.
                        foreach (string value in fieldState.ValueVisibile.Keys.ToArray())
                        {
                            bool oldValVis = true;
                            if (fieldState.ValueVisibile.ContainsKey(value)) oldValVis = fieldState.ValueVisibile[value];
                            bool newValVis = oldValVis;
                            if (fieldState.NewValueVisibile.ContainsKey(value)) newValVis = fieldState.NewValueVisibile[value];
                            if (oldValVis != newValVis)
                            {
                                fieldState.ValueVisibile[value] = newValVis;
                                await SetValueVisibleJS(field, value, newValVis);
                            }
                        }
                    }

                    // VALUE UPDATE
                    if (fieldState.ValueUpdated)
                    {
                        // The flag is cleared before the script call, so a failing call is not
                        // retried on the next pass.
                        fieldState.ValueUpdated = false;
                        await SetFieldValueJS(field, fieldState.CurrentValue);
                    }

                    // IMAGES
                    if (fieldState.FieldWillBeVisible && fieldState.DynamicImageTag)
                    {
                        // Starts from the field's default image. It switches to a resource only
                        // when the value matching CurrentValue has an Image beginning "{F:" and a
                        // Resource subscriber sets OutputData. The image is sent on every pass
                        // while the field is visible, not only when it changes.
                        string srcImage = fieldState.DynamicImageDefault;
                        FieldValue selValue = fieldState.field.Values.FirstOrDefault(val => SafeUtil.IsSameString(val.Value.ToString(), fieldState.CurrentValue));
                        if (selValue != null)
                        {
                            string imgid = selValue.Image;
                            if (imgid.StartsWith("{F:"))
                            {
                                WebBrowserResourceEventArgs rArg = new WebBrowserResourceEventArgs(selValue.Image);
                                OnResource(rArg);
                                if (rArg.OutputData != null)
                                {
                                    srcImage = rArg.OutputData;
                                }
                            }
                        }
                        await SetFieldImageJS(field, srcImage);
                    }
                }
                DoIdle();
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("UpdateFieldsVisibilityAsync", ex);
            }
        }

        /// <summary>
        /// Returns true when at least one field reports a validation failure. The count is computed
        /// synchronously, and the page markers are then updated by a pass that is not awaited.
        /// </summary>
        public bool UpdateFieldsValidation()
        {
            Dictionary<string, WebFormFieldState> formState = FormState();

            bool badValidations = false;
            var badFieldsValidation2 = formState.Values.Where(x => x.ValidationFailure).ToList();
            int icount = badFieldsValidation2.Count();
            badValidations = icount > 0;

            UpdateFieldsValidationAsync();
            return badValidations;
        }

        /// <summary>
        /// Sends setFieldValidated for every field: true for passing fields, false with the message
        /// for failing ones.
        /// </summary>
        private async Task UpdateFieldsValidationAsync()
        {
            try
            {
                Dictionary<string, WebFormFieldState> formState = FormState();

                await NavigationCompletedAsync();

                foreach (string field in formState.Keys)
                {
                    WebFormFieldState fieldState = formState[field];

                    // VALIDATION
                    if (fieldState.ValidationFailure)
                    {
                        await SetFieldValidatedJS(field, false, fieldState.ValidationMessage);

                    }
                    else
                    {
                        await SetFieldValidatedJS(field, true, fieldState.ValidationMessage);
                    }
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("UpdateFieldsValidationAsync", ex);
            }
        }


        public void SetFieldValue(string field, string value)
        {
            SetFieldValueAsync(field, value);
        }

        /// <summary>
        /// Waits for navigation and then sends the value straight to the page. The cached field
        /// state is left unchanged.
        /// </summary>
        public async Task SetFieldValueAsync(string field, string value)
        {
            try
            {
                Dictionary<string, WebFormFieldState> formState = FormState();

                await NavigationCompletedAsync();

                await SetFieldValueJS(field, value);
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("SetFieldValueAsync", ex);
            }
        }
        #endregion FORM_FIELDS_REFRESH

        #region RUNNER
        /// <summary>
        /// DoEvents runs before and after the setup starts, so pending window messages and
        /// marshalled calls are processed while the caller stays on the UI thread.
        /// </summary>
        public void SetupHtmlRunner(string initcaption, string initmessage, string title, string btn_abort, string btn_play, string btn_pause, string btn_step)
        {
            _PageState = E_PAGESTATE.Runner;
            DoIdle();
            SetupHtmlRunnerAsync(initcaption, initmessage, title, btn_abort, btn_play, btn_pause, btn_step);
            DoIdle();
        }


        private async void SetupHtmlRunnerAsync(string initcaption, string initmessage, string title, string btn_abort, string btn_play, string btn_pause, string btn_step)
        {
            try
            {
                _webView.SuspendLayout();

                // These steps block with Wait(), so they finish before the method's first await
                // returns control to the caller.
                NavigationCompletedAsync().Wait();
                // Clearing the shared form state makes FormState() and GetFormValues() return
                // empty while the runner page is shown.
                _javaScriptReceiverProxy.FormState.Clear();
                InitRunnerJS(title, btn_abort, btn_play, btn_pause, btn_step).Wait();
                SetRunnerJS(0).Wait();
                await SetProgressJS(initcaption, initmessage, 0);
            }
            finally
            {
                _webView.ResumeLayout();
            }
        }

        #endregion RUNNER

        #region COMPLETED_PAGE
        public void SetupHtmlCompleted(string header, string message, string imgSource, string btn_restart, string btn_log, string btn_packandgo, bool disable_packandgo)
        {
            _PageState = E_PAGESTATE.Completed;
            DoIdle();
            SetupHtmlCompletedAsync(header, message, imgSource, btn_restart, btn_log, btn_packandgo, disable_packandgo);
            DoIdle();
        }

        private async void SetupHtmlCompletedAsync(string header, string message, string imgSource, string btn_restart, string btn_log, string btn_packandgo, bool disable_packandgo)
        {
            try
            {
                _webView.SuspendLayout();

                // The continuation is an async lambda, so the awaited task completes when the
                // lambda reaches its first await. Layout can then resume before initCompleted and
                // setCompleted finish.
                await NavigationCompletedAsync()
                    .ContinueWith(async x => {
                        await InitCompletedJS(btn_restart, btn_log, btn_packandgo, disable_packandgo);
                        await SetCompletedJS(header, message, imgSource);
                    });
            }
            finally
            {
                _webView.ResumeLayout();
            }
        }

        #endregion COMPLETED_PAGE

        #region PROGRESS
        /// <summary>
        /// Progress updates are fire-and-forget, with messages pumped on both sides of the call.
        /// </summary>
        public void SetProgress(string caption, string message, double percent)
        {
            DoIdle();
            SetProgressAsync(caption, message, percent);
            DoIdle();
        }

        private async void SetProgressAsync(string caption, string message, double percent)
        {
            await SetProgressJS(caption, message, percent);
        }


        public void SetRunner(int mode)
        {
            DoIdle();
            SetRunnerAsync(mode);
            DoIdle();
        }


        private async void SetRunnerAsync(int mode)
        {
            await SetRunnerJS(mode);
        }
        #endregion PROGRESS

        #region HOURGLASS
        /// <summary>
        /// Changes only the WebView2 control's cursor on its UI thread. No script is called.
        /// </summary>
        public void SetHourglass(bool value)
        {
            if (value) CursorWait(); else CursorNormal();
        }


        private async void SetHourglassAsync(bool value)
        {
            await SetHourglassJS(value);
        }

        private void CursorWait()
        {
            _webView.InvokeIfRequired(() => _webView.Cursor = System.Windows.Forms.Cursors.WaitCursor);
        }

        private void CursorNormal()
        {
            _webView.InvokeIfRequired(() => _webView.Cursor = System.Windows.Forms.Cursors.Default);
        }
        #endregion HOURGLASS


        #region COMMON
        public void Focus()
        {
            _webView.InvokeIfRequired(() => _webView.Focus());
        }

        public Dictionary<string, WebFormFieldState> FormState()
        {
            lock (_syncobject)
            {
                return _javaScriptReceiverProxy.FormState;
            }
        }

        /// <summary>
        /// Maps each field's VariabilizedName() to its current value. Dictionary.Add throws
        /// ArgumentException if two fields produce the same name.
        /// </summary>
        public Dictionary<string, string> GetFormValues()
        {
            Dictionary<string, string> valuepairs = new Dictionary<string, string>();
            Dictionary<string, WebFormFieldState> formState = FormState();
            foreach (WebFormFieldState fieldState in formState.Values)
            {
                valuepairs.Add(fieldState.field.VariabilizedName(), fieldState.CurrentValue);
            }
            return valuepairs;
        }

        public E_PAGESTATE GetPageState()
        {
            return _PageState;
        }

        public void SetPageState(E_PAGESTATE state)
        {
            _PageState = state;
        }

        /// <summary>
        /// Sleep(0) gives up the rest of the time slice. DoEvents processes pending messages,
        /// including marshalled Invoke calls and WebView2 callbacks.
        /// </summary>
        public void DoIdle()
        {
            Thread.Sleep(0);
            Application.DoEvents();
        }

        #endregion COMMON


        #region INTERNALS
        /// <summary>
        /// A failed navigation leaves the flag false, so waiters run until the timeout.
        /// </summary>
        private void _webView_NavigationCompleted(object sender, CoreWebView2NavigationCompletedEventArgs e)
        {
            SystemUtil.Trace("NavigationCompletedEvent received.");
            if (e.IsSuccess) _navigationCompleted = true;
        }


        /// <summary>
        /// Backslashes are escaped first, so the backslashes added by the later replacements are
        /// not doubled again. For example, it's becomes it\'s for use inside a single-quoted
        /// JavaScript literal. Null stays null, and string interpolation turns it into empty text.
        /// </summary>
        private string SafeJSString(string msg)
        {
            if (msg == null) return null;
            return msg
                .Replace("\\", "\\\\")
                .Replace("\t", "\\t")
                .Replace("\r", "\\r")
                .Replace("\n", "\\n")
                .Replace("'", "\\'")
                ;
        }
        #endregion INTERNALS


        #region SCRIPT_FUNCTIONS

        /// <summary>
        /// The arguments go into double-quoted JavaScript literals exactly as given, without
        /// SafeJSString.
        /// </summary>
        private async Task InitFormJS( string btn_config, string tip_config)
        {
            await SafeExecuteScriptAsync($"initForm(\"{btn_config}\",\"{tip_config}\")");
        }

        private async Task InitRunnerJS(string title, string btn_abort, string btn_play, string btn_pause, string btn_step)
        {
            await SafeExecuteScriptAsync($"initRunner(\"{title}\",\"{btn_abort}\",\"{btn_play}\",\"{btn_pause}\",\"{btn_step}\")");
        }

        private async Task InitCompletedJS(string btn_restart, string btn_log, string btn_packandgo, bool disable_packandgo )
        {
            string script;
            if (disable_packandgo)
                script = $"initCompleted(\"{btn_restart}\",\"{btn_log}\",\"{btn_packandgo}\",true)";
            else
                script = $"initCompleted(\"{btn_restart}\",\"{btn_log}\",\"{btn_packandgo}\",false)";
            await SafeExecuteScriptAsync(script);
        }

        private async Task SetupTooltipsJS()
        {
            await SafeExecuteScriptAsync("setupTooltips()");
        }

        private async Task SetFieldVisibleJS(string field, bool visibility)
        {
            string script;
            if (visibility)
                script = $"setFieldVisible(\"{field}\",true)";
            else
                script = $"setFieldVisible(\"{field}\",false)";
            await SafeExecuteScriptAsync( script);
        }

        private async Task SetValueVisibleJS(string field, string value, bool visibility)
        {
            field = SafeJSString(field);
            value = SafeJSString(value);
            string script;
            if (visibility)
                script = $"setValueVisible('{field}','{value}',true)";
            else
                script = $"setValueVisible('{field}','{value}',false)";
            await SafeExecuteScriptAsync( script);
        }

        private async Task SetFieldValueJS(string field, string value)
        {
            field = SafeJSString(field);
            value = SafeJSString(value);
            string script = $"setFieldValue('{field}','{value}')";
            await SafeExecuteScriptAsync( script);
        }

        private async Task SetFieldImageJS(string field, string image)
        {
            field = SafeJSString(field);
            image = SafeJSString(image);
            string script = $"setFieldImage('{field}','{image}')";
            await SafeExecuteScriptAsync( script);
        }

        private async Task SetFieldValidatedJS(string field, bool validation, string message)
        {
            field = SafeJSString(field);
            message = SafeJSString(message);
            string script;
            if (validation)
                script = $"setFieldValidated('{field}',true,'{message}')";
            else
                script = $"setFieldValidated('{field}',false,'{message}')";
            await SafeExecuteScriptAsync( script);
        }

        private async Task SetProgressJS(string caption, string message, double percent)
        {
            caption = SafeJSString(caption);
            message = SafeJSString(message);
            // The invariant culture makes 12.5 come out as '12.5' whatever the thread culture's
            // decimal separator.
            string perc = SafeJSString(percent.ToString(CultureInfo.InvariantCulture));
            await SafeExecuteScriptAsync( $"setProgress('{caption}','{message}','{perc}')");
        }

        private async Task SetRunnerJS(int mode)
        {
            await SafeExecuteScriptAsync( $"setRunner({mode})");
        }

        private async Task SetHourglassJS(bool value)
        {
            await SafeExecuteScriptAsync($"setHourglass({value})");
        }

        private async Task SetCompletedJS(string header, string message, string imgsource)
        {
            header = SafeJSString(header);
            message = SafeJSString(message);
            await SafeExecuteScriptAsync($"setCompleted('{header}','{message}','{imgsource}')");
        }
        #endregion SCRIPT_FUNCTIONS

        #region APP_FUNCTIONS
        public bool IsBrowserInitialized()
        {
            return _webViewInitialized;
        }

        public bool IsNavigationCompleted()
        {
            return _navigationCompleted;
        }
        #endregion APP_FUNCTIONS

        #region JAVASCRIPT
        /// <summary>
        /// Each parameter is JSON-serialized into a JavaScript literal. For example, ("f", "a\"b",
        /// 3) gives f("a\"b", 3);, and a null parameter array gives f();.
        /// </summary>
        private async Task<string> ExecuteScriptFunctionAsync(string functionName, params object[] parameters)
        {
            string script = functionName + "(";
            if (parameters != null)
            {
                for (int i = 0; i < parameters.Length; i++)
                {
                    script += JsonConvert.SerializeObject(parameters[i]);
                    if (i < parameters.Length - 1)
                    {
                        script += ", ";
                    }
                }
            }
            script += ");";
            return await SafeExecuteScriptAsync(script);
        }

        private delegate Task<string> delSafeExecuteScriptAsync(string script);

        /// <summary>
        /// Off the UI thread, this calls itself through Control.Invoke, so ExecuteScriptAsync is
        /// always started on the control's thread, and returns the task created there.
        /// </summary>
        private Task<string> SafeExecuteScriptAsync(string script)
        {
            Task<string> task = null;
            if (_webView.InvokeRequired)
            {
                delSafeExecuteScriptAsync del = new delSafeExecuteScriptAsync(SafeExecuteScriptAsync);
                task = (Task<string>)_webView.Invoke(del, new object[] { script });
            }
            else
            {
                task = _webView.ExecuteScriptAsync(script);
            }
            return task;
        }
        #endregion JAVASCRIPT

        /// <summary>
        /// Number of 200 ms polls before giving up. 25 allows about 5 seconds.
        /// </summary>
        static private int _timeout = 25;
        /// <summary>
        /// Uses the flags as fast paths, otherwise blocks the calling thread on the polling task.
        /// </summary>
        private bool WaitWebViewInitialized()
        {
            if (_webViewInitializingException) return false;
            if (_webViewInitialized) return true;
            return WebViewInitializedAsync().Result;
        }

        private bool WaitNavigationCompleted()
        {
            if (_navigationCompleted) return true;
            return NavigationCompletedAsync().Result;
        }

        /// <summary>
        /// Polls on a thread pool thread until the flag is set, the limit is passed or the control
        /// is disposing. The 25 failed checks sleep 200 ms each, and the 26th check ends the loop
        /// after about 5 seconds. It returns the flag itself, so a timeout yields false.
        /// </summary>
        private Task<bool> NavigationCompletedAsync()
        {
            Task<bool> task = Task<bool>.Factory.StartNew(() => {
                bool navCompleted = false;
                int icount = 0;
                while (!navCompleted)
                {
                    icount++;
                    navCompleted = (_navigationCompleted || icount > _timeout) || _webView.Disposing;
                    if (!navCompleted)
                    {
                        Thread.Sleep(200);
                    }
                }
                if (icount > _timeout)
                    SystemUtil.Trace("NavigationCompletedAsync TIMED OUT");
                return _navigationCompleted;
            });
            return task;
        }

        /// <summary>
        /// Same polling as NavigationCompletedAsync, applied to the initialization flag.
        /// </summary>
        private Task<bool> WebViewInitializedAsync()
        {
            Task<bool> task = Task<bool>.Factory.StartNew(() => {
                bool webviewInit = false;
                int icount = 0;
                while (!webviewInit)
                {
                    icount++;
                    webviewInit = (_webViewInitialized || icount > _timeout) || _webView.Disposing;
                    if (!webviewInit)
                    {
                        Thread.Sleep(200);
                    }
                }
                if (icount > _timeout)
                    SystemUtil.Trace("WebViewInitializedAsync TIMED OUT");
                return _webViewInitialized;
            });
            return task;
        }

        public void ShowDevToolWindow()
        {
            _webView.CoreWebView2.OpenDevToolsWindow();
        }


        #region IDisposable Support
        /// <summary>
        /// Disposes the control and then the receiver proxy. Any exception from either is
        /// swallowed.
        /// </summary>
        public void Dispose()
        {
            try
            {
                if (_webView != null)
                {
                    _webView.Dispose();
                }
                if (_javaScriptReceiverProxy != null) _javaScriptReceiverProxy.Dispose();
            }
            catch (Exception) { }
        }
        #endregion IDisposable Support
    }
}
