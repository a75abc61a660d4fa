// Stand-in for the sign-in service's OAuth 2.0 endpoints, which can't be reached here (a sign-in
// service is not rebuilt). A plain loopback HTTP server:
//   GET  …/auth   (any path ending in "auth"): signs the machine's user in at once and gives an
//                 authorization code: a redirect to redirect_uri?code=…&state=… for a loopback
//                 redirect_uri, else a page whose title is "Success code=<code>".
//   POST …/token  (any path ending in "token"): grant_type=authorization_code exchanges an issued,
//                 unused code (same redirect_uri) for an access and a refresh token;
//                 grant_type=refresh_token gives a new access token for an issued refresh token.
//                 Anything else: 400 {"error":"invalid_grant"}.
// Client ids, secrets and PKCE verifiers are not checked. Refresh tokens are kept in
// <dataDir>/refresh_tokens.txt when a data folder is given.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net;
using System.Text;
using System.Threading;
using System.Web;
using Newtonsoft.Json;

namespace TokenEndpoint
{
    public class TokenEndpointServer : IDisposable
    {
        private readonly HttpListener m_listener = new HttpListener();
        /// <summary>
        /// Issued codes stay here until they are exchanged, with no time limit. OAuth 2.0 codes
        /// expire shortly after they are issued.
        /// </summary>
        private readonly Dictionary<string, string> m_codes = new Dictionary<string, string>();
        private readonly HashSet<string> m_refreshTokens = new HashSet<string>();
        private readonly string m_tokenFile;
        private Thread m_thread;

        /// <param name="baseUrl">e.g. http://127.0.0.1:8765/</param>
        /// <param name="dataDir">folder for the issued refresh tokens, or null to keep them in memory</param>
        public TokenEndpointServer(string baseUrl, string dataDir)
        {
            BaseUrl = baseUrl.EndsWith("/") ? baseUrl : baseUrl + "/";
            m_listener.Prefixes.Add(BaseUrl);
            if (!string.IsNullOrEmpty(dataDir))
            {
                Directory.CreateDirectory(dataDir);
                m_tokenFile = Path.Combine(dataDir, "refresh_tokens.txt");
                if (File.Exists(m_tokenFile))
                {
                    m_refreshTokens.UnionWith(File.ReadAllLines(m_tokenFile));
                }
            }
        }

        public string BaseUrl { get; private set; }

        public void Start()
        {
            m_listener.Start();
            m_thread = new Thread(Serve) { IsBackground = true, Name = "TokenEndpoint" };
            m_thread.Start();
        }

        public void Dispose()
        {
            try
            {
                m_listener.Stop();
                m_listener.Close();
            }
            catch (ObjectDisposedException)
            {
            }
        }

        private void Serve()
        {
            while (m_listener.IsListening)
            {
                HttpListenerContext context;
                try
                {
                    context = m_listener.GetContext();
                }
                catch (Exception)
                {
                    return;
                }
                try
                {
                    Handle(context);
                }
                catch (Exception ex)
                {
                    Reply(context.Response, 500, "text/plain", ex.Message);
                }
            }
        }

        private void Handle(HttpListenerContext context)
        {
            string path = context.Request.Url.AbsolutePath.TrimEnd('/');
            if (context.Request.HttpMethod == "GET" && path.EndsWith("auth"))
            {
                Authorize(context.Request.QueryString, context.Response);
            }
            else if (context.Request.HttpMethod == "POST" && path.EndsWith("token"))
            {
                string body;
                using (StreamReader reader = new StreamReader(context.Request.InputStream, Encoding.UTF8))
                {
                    body = reader.ReadToEnd();
                }
                Token(HttpUtility.ParseQueryString(body), context.Response);
            }
            else
            {
                Reply(context.Response, 404, "text/plain", "not found");
            }
        }

        private void Authorize(NameValueCollection query, HttpListenerResponse response)
        {
            string redirectUri = query["redirect_uri"] ?? "";
            string code = NewToken("code");
            lock (m_codes)
            {
                m_codes[code] = redirectUri;
            }
            Uri redirect;
            if (Uri.TryCreate(redirectUri, UriKind.Absolute, out redirect) && redirect.Scheme == "http" && redirect.IsLoopback)
            {
                string target = redirectUri + (redirectUri.Contains("?") ? "&" : "?") + "code=" + Uri.EscapeDataString(code);
                if (query["state"] != null)
                {
                    target += "&state=" + Uri.EscapeDataString(query["state"]);
                }
                response.Redirect(target);
                Reply(response, 302, "text/plain", "");
                return;
            }
            Reply(response, 200, "text/html",
                "<html><head><title>Success code=" + code + "</title></head><body>Copy this code into the application: " + code + "</body></html>");
        }

        private void Token(NameValueCollection form, HttpListenerResponse response)
        {
            string grantType = form["grant_type"];
            if (grantType == "authorization_code")
            {
                string code = form["code"] ?? "";
                string redirectUri;
                lock (m_codes)
                {
                    if (!m_codes.TryGetValue(code, out redirectUri) || redirectUri != (form["redirect_uri"] ?? ""))
                    {
                        InvalidGrant(response);
                        return;
                    }
                    m_codes.Remove(code);
                }
                string refreshToken = NewToken("refresh");
                lock (m_refreshTokens)
                {
                    m_refreshTokens.Add(refreshToken);
                    if (m_tokenFile != null)
                    {
                        File.AppendAllText(m_tokenFile, refreshToken + Environment.NewLine);
                    }
                }
                Json(response, form["scope"], refreshToken);
            }
            else if (grantType == "refresh_token")
            {
                bool known;
                lock (m_refreshTokens)
                {
                    known = m_refreshTokens.Contains(form["refresh_token"] ?? "");
                }
                if (!known)
                {
                    InvalidGrant(response);
                    return;
                }
                Json(response, form["scope"], null);
            }
            else
            {
                // A missing or unrecognised grant_type gets invalid_grant here. An OAuth 2.0
                // server answers unsupported_grant_type for an unknown grant type, or
                // invalid_request when the parameter is missing.
                InvalidGrant(response);
            }
        }

        private static void Json(HttpListenerResponse response, string scope, string refreshToken)
        {
            Dictionary<string, object> token = new Dictionary<string, object>
            {
                { "access_token", NewToken("access") },
                { "expires_in", 3600 },
                { "token_type", "Bearer" },
                { "scope", scope ?? "" }
            };
            if (refreshToken != null)
            {
                token["refresh_token"] = refreshToken;
            }
            // The token reply is sent without the Cache-Control: no-store header that OAuth 2.0
            // requires on responses carrying tokens.
            Reply(response, 200, "application/json", JsonConvert.SerializeObject(token));
        }

        private static void InvalidGrant(HttpListenerResponse response)
        {
            Reply(response, 400, "application/json", "{\"error\":\"invalid_grant\",\"error_description\":\"unknown code or token\"}");
        }

        private static string NewToken(string kind)
        {
            return kind + "-" + Guid.NewGuid().ToString("N");
        }

        private static void Reply(HttpListenerResponse response, int status, string contentType, string text)
        {
            byte[] bytes = Encoding.UTF8.GetBytes(text);
            response.StatusCode = status;
            response.ContentType = contentType + "; charset=utf-8";
            response.ContentLength64 = bytes.Length;
            response.OutputStream.Write(bytes, 0, bytes.Length);
            response.OutputStream.Close();
        }
    }
}
