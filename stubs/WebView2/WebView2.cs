// Stand-in for the WebView2 browser control (Microsoft.Web.WebView2.WinForms/.Core), whose Edge
// runtime does not run here: the members 002's player page and its browser proxy call. There is
// no HTML engine: the control keeps the page it is given (NavigateToString, or the file a Source
// URI names, with http://localhost/ mapped to the folder SetVirtualHostNameToFolderMapping names),
// shows its text (no scripts or styles, one line per block), reports each navigation as completed, answers
// document.documentElement.outerHTML, with that page (JSON-encoded, as WebView2 does), and runs the
// calls of 002's pages as their own functions do (see ExecuteScriptAsync): player.htm's
// setWebControls(json), runner.htm's initRunner, setRunner and setProgress, completed.htm's
// initCompleted and setCompleted; other scripts run nowhere and return "null". The objects a page's
// script would call (AddHostObjectToScript) are kept in CoreWebView2.HostObjects, so a test calls them
// as the page's script would; a page's buttons whose onclick is fire_event_button('NAME') are shown as
// buttons that call the host object "addin"'s button(NAME), as that function does.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Text;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using System.Windows.Forms;

namespace Microsoft.Web.WebView2.Core
{
    public enum CoreWebView2HostResourceAccessKind { Deny, Allow, DenyCors }

    public class CoreWebView2EnvironmentOptions
    {
        public CoreWebView2EnvironmentOptions(string additionalBrowserArguments = null, string language = null, string targetCompatibleBrowserVersion = null, bool allowSingleSignOnUsingOSPrimaryAccount = false)
        {
            AdditionalBrowserArguments = additionalBrowserArguments;
            Language = language;
        }

        public string AdditionalBrowserArguments { get; set; }
        public string Language { get; set; }
    }

    public class CoreWebView2Environment
    {
        public string UserDataFolder { get; private set; }

        /// <summary>The stand-in's version string (the control below is what is installed).</summary>
        public static string GetAvailableBrowserVersionString(string browserExecutableFolder = null) => "0.0.0.0 (stand-in)";

        public static Task<CoreWebView2Environment> CreateAsync(string browserExecutableFolder = null, string userDataFolder = null, CoreWebView2EnvironmentOptions options = null)
        {
            return Task.FromResult(new CoreWebView2Environment { UserDataFolder = userDataFolder });
        }
    }

    public class CoreWebView2Settings
    {
        public bool AreDefaultContextMenusEnabled { get; set; } = true;
        public bool IsStatusBarEnabled { get; set; } = true;
        public bool AreDevToolsEnabled { get; set; } = true;
    }

    public class CoreWebView2
    {
        private readonly Dictionary<string, object> _hostObjects = new Dictionary<string, object>(StringComparer.Ordinal);
        private readonly Dictionary<string, string> _folders = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        public CoreWebView2Settings Settings { get; } = new CoreWebView2Settings();

        /// <summary>Stand-in only: the objects handed to AddHostObjectToScript, by name.</summary>
        public IReadOnlyDictionary<string, object> HostObjects => _hostObjects;

        public void AddHostObjectToScript(string name, object rawObject) { _hostObjects[name] = rawObject; }
        public void RemoveHostObjectFromScript(string name) { _hostObjects.Remove(name); }

        public void SetVirtualHostNameToFolderMapping(string hostName, string folderPath, CoreWebView2HostResourceAccessKind accessKind)
        {
            _folders[hostName] = folderPath;
        }

        /// <summary>The file a URI names: a file URI, or a mapped host name's folder.</summary>
        internal string LocalPath(Uri uri)
        {
            if (uri == null)
                return null;
            if (uri.IsFile)
                return uri.LocalPath;
            if (_folders.TryGetValue(uri.Host, out string folder))
                return Path.Combine(folder, Uri.UnescapeDataString(uri.AbsolutePath.TrimStart('/')));
            return null;
        }

        public void OpenDevToolsWindow() { }
    }

    public class CoreWebView2InitializationCompletedEventArgs : EventArgs
    {
        public CoreWebView2InitializationCompletedEventArgs(Exception ex) { InitializationException = ex; }
        public bool IsSuccess => InitializationException == null;
        public Exception InitializationException { get; }
    }

    public class CoreWebView2NavigationCompletedEventArgs : EventArgs
    {
        public CoreWebView2NavigationCompletedEventArgs(bool success) { IsSuccess = success; }
        public bool IsSuccess { get; }
        public ulong NavigationId { get; set; }
    }
}

namespace Microsoft.Web.WebView2.WinForms
{
    using Microsoft.Web.WebView2.Core;

    /// <summary>The browser control: keeps and shows the page's text, see the file's header.</summary>
    public class WebView2 : Control, System.ComponentModel.ISupportInitialize
    {
        private Uri _source;

        public event EventHandler<CoreWebView2InitializationCompletedEventArgs> CoreWebView2InitializationCompleted;
        public event EventHandler<CoreWebView2NavigationCompletedEventArgs> NavigationCompleted;

        public CoreWebView2 CoreWebView2 { get; private set; }

        /// <summary>Stand-in only: the HTML of the page shown now.</summary>
        public string DocumentHtml { get; private set; } = string.Empty;

        public Task EnsureCoreWebView2Async(CoreWebView2Environment environment = null)
        {
            if (CoreWebView2 == null)
            {
                CoreWebView2 = new CoreWebView2();
                CoreWebView2InitializationCompleted?.Invoke(this, new CoreWebView2InitializationCompletedEventArgs(null));
            }
            return Task.CompletedTask;
        }

        public Uri Source
        {
            get { return _source; }
            set
            {
                _source = value;
                string file = CoreWebView2?.LocalPath(value);
                bool ok = value != null && (value.ToString() == "about:blank" || (file != null && File.Exists(file)));
                Show(ok && file != null ? File.ReadAllText(file, Encoding.UTF8) : string.Empty);
                NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(ok));
            }
        }

        public void NavigateToString(string htmlContent)
        {
            _source = new Uri("about:blank");
            Show(htmlContent ?? string.Empty);
            NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(true));
        }

        public void Reload()
        {
            if (_source != null && _source.ToString() != "about:blank")
                Source = _source;
            else
                NavigationCompleted?.Invoke(this, new CoreWebView2NavigationCompletedEventArgs(true));
        }

        /// <summary>
        /// The page's HTML for document.documentElement.outerHTML (JSON-encoded). A call of a function
        /// of 002's pages changes the page as that function does: setWebControls(json) puts the
        /// controls (the JSON text of a JSON string) into #webcontrols; initRunner(title, abort, play,
        /// pause, step) sets the title and the runner's buttons, setRunner(mode) enables them (0 none,
        /// 1 running, 2 paused), setProgress(caption, message, percent) the progress; initCompleted
        /// (restart, log, packandgo, disablePackAndGo) sets the completed page's buttons,
        /// setCompleted(header, message, image) its header, message and image. Any other script: "null".
        /// </summary>
        public Task<string> ExecuteScriptAsync(string javaScript)
        {
            string script = (javaScript ?? string.Empty).Trim().TrimEnd(';').Trim();
            if (script == "document.documentElement.outerHTML")
                return Task.FromResult(JsonString(DocumentHtml));
            var call = Regex.Match(script, @"^(\w+)\((.*)\)$", RegexOptions.Singleline);
            List<string> a = call.Success ? Arguments(call.Groups[2].Value) : null;
            string html = DocumentHtml;
            string text(int i) => System.Net.WebUtility.HtmlEncode(a[i]);
            switch (a == null ? "" : call.Groups[1].Value + "/" + a.Count)
            {
                case "setWebControls/1":
                    string controls = JsonUnquote(a[0].Trim());
                    if (controls != null) html = SetContent(html, "webcontrols", controls);
                    break;
                case "initRunner/5":
                    html = SetContent(html, "title", text(0));
                    html = SetAttribute(SetAttribute(html, "btnAbort", "value", text(1)), "btnPlay", "value", text(2));
                    html = SetAttribute(SetAttribute(html, "btnPause", "value", text(3)), "btnStep", "value", text(4));
                    break;
                case "setRunner/1":
                    html = SetAttribute(SetAttribute(html, "btnAbort", "disabled", a[0] == "0" ? "disabled" : null), "btnPlay", "disabled", a[0] != "2" ? "disabled" : null);
                    html = SetAttribute(SetAttribute(html, "btnPause", "disabled", a[0] != "1" ? "disabled" : null), "btnStep", "disabled", a[0] != "2" ? "disabled" : null);
                    break;
                case "setProgress/3":
                    html = SetContent(SetContent(SetContent(html, "caption", a[0]), "message", a[1]), "percent", text(2) + "%");
                    break;
                case "initCompleted/4":
                    html = SetAttribute(SetAttribute(html, "btnRestart", "value", text(0)), "btnLog", "value", text(1));
                    html = SetAttribute(SetAttribute(html, "btnPackAndGo", "value", text(2)), "btnPackAndGo", "disabled", a[3] == "true" ? "disabled" : null);
                    break;
                case "setCompleted/3":
                    html = SetAttribute(SetContent(SetContent(html, "header", a[0]), "message", a[1]), "image", "src", text(2));
                    break;
            }
            if (html != DocumentHtml) Show(html);
            return Task.FromResult("null");
        }

        /// <summary>The arguments of a call: string literals ('…' or "…") unquoted, other values (numbers, true, false) as written; null when they do not read.</summary>
        private static List<string> Arguments(string s)
        {
            var args = new List<string>();
            var m = Regex.Match(s, @"\G\s*(?:""((?:[^""\\]|\\.)*)""|'((?:[^'\\]|\\.)*)'|([\w.+-]+))\s*(,|$)", RegexOptions.Singleline);
            for (; m.Success; m = m.NextMatch())
            {
                args.Add(m.Groups[3].Success ? m.Groups[3].Value : JsonUnquote("\"" + (m.Groups[1].Success ? m.Groups[1].Value : m.Groups[2].Value) + "\""));
                if (m.Groups[4].Value == "") return args.Contains(null) ? null : args;
            }
            return s.Trim() == "" ? args : null;
        }

        /// <summary>The page with the content of the element whose id is <paramref name="id"/> replaced.</summary>
        private static string SetContent(string html, string id, string content)
        {
            var element = new Regex(@"(<(\w+)\b[^>]*\bid=""" + Regex.Escape(id) + @"""[^>]*>)(.*?)(</\2\s*>)", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            return element.Replace(html, m => m.Groups[1].Value + content + m.Groups[4].Value, 1);
        }

        /// <summary>The page with an attribute of the element whose id is <paramref name="id"/> set (null: removed).</summary>
        private static string SetAttribute(string html, string id, string name, string value)
        {
            var tag = new Regex(@"<\w+\b[^>]*\bid=""" + Regex.Escape(id) + @"""[^>]*>", RegexOptions.IgnoreCase);
            return tag.Replace(html, m =>
            {
                string t = Regex.Replace(m.Value, @"\s" + name + @"(\s*=\s*""[^""]*"")?(?=[\s/>])", "", RegexOptions.IgnoreCase);
                return value == null ? t : t.Insert(t.Length - (t.EndsWith("/>") ? 2 : 1), " " + name + "=\"" + value + "\"");
            }, 1);
        }

        /// <summary>The text of a JSON string literal; null when <paramref name="s"/> is not one.</summary>
        private static string JsonUnquote(string s)
        {
            if (s == null || s.Length < 2 || s[0] != '"' || s[s.Length - 1] != '"')
                return null;
            var sb = new StringBuilder();
            for (int i = 1; i < s.Length - 1; i++)
            {
                char c = s[i];
                if (c != '\\') { sb.Append(c); continue; }
                if (++i >= s.Length - 1) return null;
                switch (s[i])
                {
                    case 'n': sb.Append('\n'); break;
                    case 'r': sb.Append('\r'); break;
                    case 't': sb.Append('\t'); break;
                    case 'b': sb.Append('\b'); break;
                    case 'f': sb.Append('\f'); break;
                    case 'u':
                        if (i + 4 >= s.Length) return null;
                        sb.Append((char)Convert.ToInt32(s.Substring(i + 1, 4), 16));
                        i += 4;
                        break;
                    default: sb.Append(s[i]); break;
                }
            }
            return sb.ToString();
        }

        private void Show(string html)
        {
            DocumentHtml = html;
            Text = html;
            Invalidate();
            ShowButtons();
        }

        private static readonly Regex PageButton = new Regex(@"<input\b[^>]*\bonclick=""fire_event_button\('([^']*)'\)""[^>]*>", RegexOptions.IgnoreCase);
        private readonly FlowLayoutPanel buttons = new FlowLayoutPanel { Dock = DockStyle.Bottom, AutoSize = true };

        /// <summary>The page's buttons that call fire_event_button('NAME') (not hidden), as buttons that call the host object "addin"'s button(NAME); a disabled one is greyed.</summary>
        private void ShowButtons()
        {
            if (!IsHandleCreated) return;
            if (InvokeRequired) { BeginInvoke((Action)ShowButtons); return; }
            if (buttons.Parent == null) Controls.Add(buttons);
            foreach (Control old in buttons.Controls.Cast<Control>().ToList()) old.Dispose();
            foreach (Match m in PageButton.Matches(DocumentHtml))
            {
                if (Regex.IsMatch(m.Value, @"display\s*:\s*none", RegexOptions.IgnoreCase)) continue;
                string name = m.Groups[1].Value;
                var value = Regex.Match(m.Value, @"\svalue=""([^""]*)""", RegexOptions.IgnoreCase);
                var button = new Button { Text = System.Net.WebUtility.HtmlDecode(value.Groups[1].Value), AutoSize = true, UseMnemonic = false, Enabled = !Regex.IsMatch(m.Value, @"\sdisabled(?=[\s/>=])", RegexOptions.IgnoreCase) };
                button.Click += (s, e) =>
                {
                    if (CoreWebView2 != null && CoreWebView2.HostObjects.TryGetValue("addin", out object host))
                        host.GetType().GetMethod("button")?.Invoke(host, new object[] { name });
                };
                buttons.Controls.Add(button);
            }
        }

        protected override void OnHandleCreated(EventArgs e)
        {
            base.OnHandleCreated(e);
            ShowButtons();
        }

        private static string JsonString(string s)
        {
            var sb = new StringBuilder("\"");
            foreach (char c in s)
            {
                switch (c)
                {
                    case '"': sb.Append("\\\""); break;
                    case '\\': sb.Append("\\\\"); break;
                    case '\n': sb.Append("\\n"); break;
                    case '\r': sb.Append("\\r"); break;
                    case '\t': sb.Append("\\t"); break;
                    default:
                        if (c < ' ') sb.AppendFormat("\\u{0:x4}", (int)c); else sb.Append(c);
                        break;
                }
            }
            return sb.Append('"').ToString();
        }

        /// <summary>The page's text as it would read: no scripts or styles, one line per block, an input's value in brackets (the buttons shown as buttons left out).</summary>
        internal static string PageText(string html)
        {
            string t = Regex.Replace(html ?? string.Empty, @"<(script|style)[^>]*>.*?</\1\s*>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
            t = PageButton.Replace(t, "");
            t = Regex.Replace(t, @"<input[^>]*?value\s*=\s*""([^""]*)""[^>]*>", " [$1] ", RegexOptions.IgnoreCase);
            t = Regex.Replace(t, @"<option[^>]*>", " - ", RegexOptions.IgnoreCase);
            t = Regex.Replace(t, @"<(br|/div|/p|/tr|/li|/h\d|/option|/label|/select)[^>]*>", "\n", RegexOptions.IgnoreCase);
            t = Regex.Replace(t, @"<[^>]+>", " ");
            t = System.Net.WebUtility.HtmlDecode(t);
            t = Regex.Replace(t, @"[ \t]+", " ");
            t = Regex.Replace(t, @"\s*\n\s*", "\n").Trim();
            return t;
        }

        protected override void OnPaint(PaintEventArgs e)
        {
            base.OnPaint(e);
            TextRenderer.DrawText(e.Graphics, PageText(DocumentHtml), Font, ClientRectangle, ForeColor, TextFormatFlags.WordBreak | TextFormatFlags.NoPrefix);
        }

        public void BeginInit() { }
        public void EndInit() { }
    }
}
