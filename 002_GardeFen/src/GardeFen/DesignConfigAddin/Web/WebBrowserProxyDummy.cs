/*
 * Implements IWebBrowserProxy without any browser. Only progress reaches the caller, passed to the
 * delegate given at construction. Navigation, hourglass, page-state, runner and completed-page
 * calls do nothing. The form, page-query, script and initialization-check members throw
 * NotImplementedException, so code that reaches them must use a real proxy.
 */
using System;
using System.Collections.Generic;

namespace GardeFen.DesignConfigAddin.Web
{
    class WebBrowserProxyDummy : IWebBrowserProxy, IDisposable
    {
        /// <summary>
        /// Receives every SetProgress call. It may be null, and then progress is dropped.
        /// </summary>
        ProgressDelegate _progress;

        /// <summary>
        /// Each event starts with an empty handler, so the delegate is never null. This class never
        /// raises any of them.
        /// </summary>
        public event EventHandler<WebBrowserSubmitEventArgs> Submit = (a,c) => { };
        public event EventHandler<WebBrowserChangeEventArgs> Change = (a, c) => { };
        public event EventHandler<WebBrowserButtonEventArgs> Button = (a, c) => { };
        public event EventHandler<WebBrowserResourceEventArgs> Resource = (a, c) => { };

        /// <summary>
        /// The delegate is stored as given, and null is accepted because SetProgress checks for it.
        /// </summary>
        public WebBrowserProxyDummy(ProgressDelegate ProgressAction)
        {
            _progress = ProgressAction;
        }

        public void Dispose()
        {
        }

        public void EmitWebPageHtml(string html, string resourcepath)
        {
            throw new NotImplementedException();
        }

        public void Focus()
        {
            throw new NotImplementedException();
        }

        public Dictionary<string, WebFormFieldState> FormState()
        {
            throw new NotImplementedException();
        }

        public Dictionary<string, string> GetFormValues()
        {
            throw new NotImplementedException();
        }

        public E_PAGESTATE GetPageState()
        {
            throw new NotImplementedException();
        }

        public string GetWebPageHtml()
        {
            throw new NotImplementedException();
        }

        public void InitializeWebPage()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Does nothing, so callers that navigate before reporting progress work with this proxy.
        /// </summary>
        public void NavigateToFile(string htmlFile)
        {
        }

        public void SaveHtmlPage(string playerFile, bool openPage)
        {
            throw new NotImplementedException();
        }

        public void SetHourglass(bool value)
        {
        }

        public void SetPageState(E_PAGESTATE state)
        {
        }

        /// <summary>
        /// Packs the three arguments into a new ProgressState for each call. For example, ("Build",
        /// "step 2", 40.0) reaches the delegate as Caption "Build", Message "step 2", Percentage
        /// 40.0.
        /// </summary>
        public void SetProgress(string caption, string message, double percent)
        {
            if (_progress != null)
            {
                ProgressState pState = new ProgressState()
                {
                    Caption = caption,
                    Message = message,
                    Percentage = percent
                };
                _progress(pState);
            }
        }

        public void SetRunner(int mode)
        {
        }

        public void SetupHtmlCompleted(string header, string message, string imgSource, string btn_restart, string btn_log, string btn_packandgo, bool disable_packandgo)
        {
        }

        public void SetupHtmlForm(string htmlControls, Dictionary<string, WebFormFieldState> formState, string btn_config, string tip_config)
        {
            throw new NotImplementedException();
        }

        public void SetupHtmlRunner(string initcaption, string initmessage, string title, string btn_abort, string btn_play, string btn_pause, string btn_step)
        {
        }

        public bool UpdateFieldsValidation()
        {
            throw new NotImplementedException();
        }

        public void UpdateFieldsValueAndVisibility()
        {
            throw new NotImplementedException();
        }

        /// <summary>
        /// Nested delegate type, so callers name it as WebBrowserProxyDummy.ProgressDelegate.
        /// </summary>
        public delegate void ProgressDelegate(ProgressState pState);

        /// <summary>
        /// Explicit interface implementation, reachable only through an IWebBrowserProxy reference.
        /// </summary>
        void IWebBrowserProxy.DoIdle()
        {
            throw new NotImplementedException();
        }

        public bool IsBrowserInitialized()
        {
            throw new NotImplementedException();
        }

        bool IWebBrowserProxy.IsNavigationCompleted()
        {
            throw new NotImplementedException();
        }

        public void SetFieldValue(string field, string value)
        {
            throw new NotImplementedException();
        }
    }
}
