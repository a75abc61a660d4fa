// Stand-in for the WebView2 browser control (Microsoft.Web.WebView2.WinForms/.Core), whose Edge
// runtime does not run here: the members 002's player page and its browser proxy call. There is
// no HTML engine: the control keeps the page it is given (NavigateToString, or the file a Source
// URI names, with http://localhost/ mapped to the folder SetVirtualHostNameToFolderMapping names),
// shows its text (no scripts or styles, one line per block), reports each navigation as completed, answers
// document.documentElement.outerHTML, with that page (JSON-encoded, as WebView2 does),
// and the player page's setWebControls(json) by putting the controls into its #webcontrols element;
// other scripts run nowhere and return "null". The objects a page's script would call
// (AddHostObjectToScript) are kept in CoreWebView2.HostObjects, so a test calls them as the page's
// script would.
using System;
using System.Collections.Generic;
using System.IO;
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
        /// The page's HTML for document.documentElement.outerHTML (JSON-encoded). The player page's
        /// setWebControls(json) puts the controls (the JSON text of a JSON string) into the page's
        /// element #webcontrols, as the page's own function does. Any other script: "null".
        /// </summary>
        public Task<string> ExecuteScriptAsync(string javaScript)
        {
            string script = (javaScript ?? string.Empty).Trim().TrimEnd(';').Trim();
            if (script == "document.documentElement.outerHTML")
                return Task.FromResult(JsonString(DocumentHtml));
            var call = Regex.Match(script, @"^setWebControls\((.*)\)$", RegexOptions.Singleline);
            if (call.Success)
            {
                string json = JsonUnquote(call.Groups[1].Value.Trim());
                string html = json != null ? JsonUnquote(json.Trim()) : null;
                var target = new Regex(@"(<div id=""webcontrols""[^>]*>)(.*?)(</div>)", RegexOptions.Singleline | RegexOptions.IgnoreCase);
                if (html != null && target.IsMatch(DocumentHtml))
                    Show(target.Replace(DocumentHtml, m => m.Groups[1].Value + html + m.Groups[3].Value, 1));
            }
            return Task.FromResult("null");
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

        /// <summary>The page's text as it would read: no scripts or styles, one line per block, an input's value in brackets.</summary>
        internal static string PageText(string html)
        {
            string t = Regex.Replace(html ?? string.Empty, @"<(script|style)[^>]*>.*?</\1\s*>", "", RegexOptions.Singleline | RegexOptions.IgnoreCase);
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
