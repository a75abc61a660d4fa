/*
 * Lets a COM host sign a user in to YouTube with OAuth 2.0, upload a video and poll its progress,
 * search and page through videos, rate, report and comment on them, and drive a separate
 * screen-recording process. Sign-in state lives in the token fields and a lazily built
 * UserCredential. ValidateAccessToken restores an encrypted refresh token from the user settings
 * and refreshes the access token before each authorized call. GetYouTubeService then authorizes
 * with that credential when m_bLoggedIn is set, or with the API key otherwise. Search keeps its
 * last request and response so GetNext and GetPrev can follow page tokens. Recording launches a
 * helper executable with a per-launch pipe name, then sends it pipe-separated text commands over a
 * named pipe while a border form outlines the captured region.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Windows.Forms;
using System.Runtime.InteropServices;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Auth.OAuth2.Flows;
using Google.Apis.Auth.OAuth2.Requests;
using Google.Apis.Auth.OAuth2.Responses;
using Google.Apis.Requests;
using Google.Apis.YouTube.v3;
using Google.Apis.YouTube.v3.Data;
using System.Net;
using System.Diagnostics.Eventing.Reader;
using System.IO.Pipes;
using System.Threading;
using System.Threading.Tasks;
using System.Net.Sockets;
using System.Text;
using System.Security.Cryptography;
using System.Security.Principal;
using Google.Apis.Services;
using Google.Apis.Upload;
using Newtonsoft.Json;
using Google.Apis.Util;

namespace SERecordAndPublish
{
    /// <summary>
    /// ClassInterfaceType.None means COM clients reach this object only through the two implemented
    /// interfaces. The fixed Guid keeps the class ID the same for every registration, so host code
    /// that creates the object by that ID keeps working after a rebuild.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("9DA872C5-E913-4D5E-B69E-5614771E1A1A")]
    [ComVisible(true)]
    public class SERecordAndPublishClass : ISEPublishAndSearchVideos, ISERecord
    {
        /// <summary>
        /// Returns a message number that is the same in every process that registers the same
        /// string. performCodeExchange uses it to tell host windows that the sign-in has changed.
        /// </summary>
        [DllImport("user32.dll", SetLastError = true, CharSet = CharSet.Auto)]
        public static extern uint RegisterWindowMessage(string lpString);

        /// <summary>
        /// Native cdecl export that receives the registered message number. It is called only after
        /// a browser sign-in finishes; a missing DLL or entry point is caught at the call site.
        /// </summary>
        [DllImport("docmgmt.dll", CallingConvention = CallingConvention.Cdecl)]
        public static extern void JSendMessageToCommunitWindows(uint nMessage);

        private static byte[] s_aditionalEntropy = { 0, 0, 0, 0, 0 };

        #region Public declarations

        /// <summary>
        /// Integer result codes returned through COM: 0 is success and 1 a general failure. Many
        /// members also return the literal 1 or 4, which have no named constant here.
        /// </summary>
        private const int Error_NoError = (0);
        private const int Error_GenericError = (1);
        /// <summary>
        /// The same value 10 is also reused by the recording methods as the margin added on each
        /// side of a region when sizing the border. For example, left 100 and right 900 become 90
        /// and 910.
        /// </summary>
        private const int Error_NoLinkedYouTubeAccount = (10);

        /// <summary>
        /// Passed as ApplicationName to every YouTubeService that GetYouTubeService builds.
        /// </summary>
        private string m_application = "SolidEdgeST6";

        //For search
        private int m_iPageSize = 20;
        private int m_iFeaturedPageSize = 10;

        //search and hash tags
        private string[] m_SEUploadTags = new string[] { "Solid Edge", "SE2021", "CAD", "Computer Aided Design"}; 
        /// <summary>
        /// SearchVideos appends each entry to the query after a comma. A key "gear" with one tag T
        /// becomes "gear,T", and an empty key gives just T. The leading space inside the entry is
        /// kept as written.
        /// </summary>
        private string[] m_SESearchTags = new string[] { " Solid Edge" }; 

        /// <summary>
        /// Filled from the channel title by UpdateAccessToken, and also passed as the user id when
        /// GetUserCredentials builds a credential.
        /// </summary>
        private string m_UserName;
        private string m_UserFullName;
        /// <summary>
        /// Set to true only by UpdateAccessToken and to false by the constructor and Logout.
        /// GetYouTubeService reads it to choose between credential and API-key access.
        /// </summary>
        private bool m_bLoggedIn;

        /// <summary>
        /// Seed values for the next credential GetUserCredentials builds. performCodeExchange
        /// writes both, and StoreRefreshToken persists m_refToken.
        /// </summary>
        private string m_refToken = "";
        private string m_accToken = "";

        /// <summary>
        /// Static, so every instance in the process shares it. StartRecordingExe passes it to each
        /// newly launched recorder.
        /// </summary>
        private static string m_LogFileDir = "";


        #region Upload

        /// <summary>
        /// Plain holder for the state of a resumable upload: byte position, HTTP verb, resume
        /// address, retry count and error text. Each property only reads or writes its field.
        /// </summary>
        internal class UserState
        {
            private long currentPosition;
            private string httpVerb;
            private Uri resumeUri;
            private int retryCounter;
            private string errorText;

            internal UserState()
            {
                currentPosition = 0;
                retryCounter = 0;
            }

            internal long CurrentPosition
            {
                get { return currentPosition; }
                set { currentPosition = value; }
            }

            internal string Error
            {
                get { return (errorText); }
                set { errorText = value; }
            }

            internal int RetryCounter
            {
                get { return (retryCounter); }
                set { retryCounter = value; }
            }

            internal string HttpVerb
            {
                get { return (httpVerb); }
                set { httpVerb = value; }
            }

            internal Uri ResumeUri
            {
                get { return (resumeUri); }
                set { resumeUri = value; }
            }
        }

        /// <summary>
        /// Out-of-band redirect value used by the GetAuthURL and SetAccessCode path, where the user
        /// pastes the code by hand. The token exchange must send the same redirect as the
        /// authorization request. The browser path in RequestAuthorizationCode builds its own
        /// loopback redirect instead.
        /// </summary>
        string m_strRedirectUri = "urn:ietf:wg:oauth:2.0:oob";
        /// <summary>
        /// Used in the paste-code authorization URL, the client secrets and the browser request.
        /// The API key below is used only when no user is signed in.
        /// </summary>
        string m_strClientID = "YOUR_CLIENT_ID.apps.googleusercontent.com";
        string m_YTAPIKey = "YOUR_API_KEY";
        /// <summary>
        /// Upload status written by OnProgress and OnDone from the upload's own thread, and read by
        /// GetProgress. Upload resets all three before starting.
        /// </summary>
        long m_nUploadProgress;
        bool m_bUploadFailed;
        bool m_bUploadComplete;
        /// <summary>
        /// Separates the refresh token from the Windows account name inside the encrypted settings
        /// value. LoadRefreshToken splits the value at its first occurrence.
        /// </summary>
        public string m_strTokenDelimiter = "{61934758-40A3-4795-AF3B-1A86186B3616}";
        /// <summary>
        /// Prefix plus a video ID gives the watch link reported after an upload and the eighth
        /// field of every search row.
        /// </summary>
        const string m_urlPrefix = "https://www.youtube.com/watch?v=";
        string m_strVidUrl;
        long m_lVidSize;
        /// <summary>
        /// Owned by the current upload. OnDone or a failed OnProgress closes it and sets it to
        /// null; CancelUpload signals m_cts.
        /// </summary>
        FileStream m_fileStream;
        CancellationTokenSource m_cts;

        Video m_YTUploadVideo;

        #endregion Upload

        #region Comments

        /// <summary>
        /// Latest comment page fetched for each video ID. GetComments continues from that page's
        /// NextPageToken, and RemoveCachedComment drops an entry so the next call starts over.
        /// </summary>
        private Dictionary<string, CommentThreadListResponse> m_mapVidIDToComments;

        #endregion Comments

        #region OAuth2

        /// <summary>
        /// Each of these is built on first use and then reused; Logout sets the credential back to
        /// null so the next use rebuilds it.
        /// </summary>
        UserCredential m_OAuth2Credentials;
        ClientSecrets m_ClientSecrets;
        GoogleAuthorizationCodeRequestUrl m_AuthCodeReqURI;

        #endregion OAuth2

        #region Search

        /// <summary>
        /// Set by SearchVideos. GetNext and GetPrev read both without a null check, so SearchVideos
        /// must run first.
        /// </summary>
        SearchListResponse m_searchListResponse;
        SearchResource.ListRequest m_SearchListRequest;

        #endregion Search

        #region Comms

        /// <summary>
        /// m_bKeepSignedIn records the choice passed to GetAuthURL. m_bKeepMeSignedIn decides
        /// whether the finalizer persists the refresh token or clears it, and is saved to the
        /// settings alongside the token.
        /// </summary>
        private bool m_bKeepSignedIn;
        private bool m_bKeepMeSignedIn;

        #endregion Comms

        #region Recording

        /// <summary>
        /// The recorder's pipe name is m_pipeName followed by m_pipeInstance. For process 4120
        /// after two launches this is "SERecordAndPublish41202", so every message goes to the most
        /// recently launched recorder.
        /// </summary>
        private string m_pipeName;
        private int m_pipeInstance;

        private Process m_proc;

        /// <summary>
        /// True while capture is running and not paused. DrawBorder and ClearBorderIfDrawn act only
        /// when it is false, so the border is not moved or hidden mid-recording.
        /// </summary>
        private bool m_isRecInProgress;
        SERecordingBorder recordingBorder;

        #endregion Recording

        #endregion Public declarations

        /// <summary>
        /// The pipe name includes the process id so recorders launched by two host processes do not
        /// share a pipe. The resolve handler lets dependency DLLs load from this assembly's folder.
        /// Any failure here is swallowed, leaving the object usable but possibly without the
        /// handler.
        /// </summary>
        public SERecordAndPublishClass()
        {
            try
            {
                m_bLoggedIn = false;
                m_pipeInstance = 0;
                m_pipeName = "SERecordAndPublish" + Process.GetCurrentProcess().Id;

                AppDomain.CurrentDomain.AssemblyResolve += SERecordAndPublishResolveEventHandler;

            }
            catch
            {
            }
        }

        /// <summary>
        /// Sets the key under which the user settings are stored, then reads the keep-signed-in
        /// flag from it. Values read or saved afterwards, including the stored refresh token,
        /// belong to that key.
        /// </summary>
        [ComVisible(true)]
        public void InitSECOMComponent(string configFolder)
        {
            Properties.Settings.Default.SettingsKey = configFolder;
            m_bKeepMeSignedIn = Properties.Settings.Default.KeepMeSignedIn;            
        }

        /// <summary>
        /// Runs on the finalizer thread whenever the garbage collector collects the object. It
        /// writes the current refresh token when m_bKeepMeSignedIn is set, and an empty one
        /// otherwise, so a later load finds nothing.
        /// </summary>
        ~SERecordAndPublishClass()
        {
            if (m_bKeepMeSignedIn == false)
            { 
                StoreRefreshToken("");
            }
            else
            {
                StoreRefreshToken(m_refToken);
            }
        }

        #region OAuth2

        // Sign-in addresses come from the settings; their defaults are the service's own.
        string authorizationEndpoint = Properties.Settings.Default.AuthorizationEndpoint;
        /// <summary>
        /// Token address used by both the library flow, through TokenEndpointInitializer, and the
        /// manual exchange in performCodeExchange.
        /// </summary>
        string tokenEndpoint = Properties.Settings.Default.TokenEndpoint;
        const string userInfoEndpoint = "https://www.googleapis.com/oauth2/v3/userinfo";

        /// <summary>
        /// Returns 1 and leaves strAuthURL unchanged when a current or stored token already
        /// validates. Otherwise it returns 0 with the consent URL the user should open, whose code
        /// is then passed to SetAccessCode. If validation throws, the URL is still produced.
        /// </summary>
        [ComVisible(true)]
        public int GetAuthURL(bool bKeepSignedIn, ref object strAuthURL)
        {
            try
            {

                m_bKeepSignedIn = bKeepSignedIn;
                if (ValidateAccessToken())
                {
                    return (1);
                }

                strAuthURL = GetAuthURIFromGoogle();
            }
            catch (Exception ex)
            {
                strAuthURL = GetAuthURIFromGoogle();
            }
            return Error_NoError;
        }

        /// <summary>
        /// The request URL is built once: "offline" access asks for a refresh token and the forced
        /// prompt shows consent every time. Build turns it into the query string returned, and an
        /// empty string comes back only if nothing could be built.
        /// </summary>
        private string GetAuthURIFromGoogle()
        {
            string strAuthURL = "";

            if (m_AuthCodeReqURI == null)
            {
                m_AuthCodeReqURI = new GoogleAuthorizationCodeRequestUrl(new Uri(Properties.Settings.Default.AuthorizationUrl))
                {
                    ClientId = m_strClientID,
                    Scope = YouTubeService.Scope.YoutubeForceSsl,
                    RedirectUri = m_strRedirectUri,
                    AccessType = "offline",
                    ResponseType = "code",
                    ApprovalPrompt = "force"
                };
            }
            if (m_AuthCodeReqURI != null)
            {
                Uri authUri = m_AuthCodeReqURI.Build();
                if (authUri != null)
                {
                    strAuthURL = authUri.AbsoluteUri;
                }
            }
            return strAuthURL;
        }

        /// <summary>
        /// Created once and kept in m_ClientSecrets. performCodeExchange reads that field directly,
        /// so a credential must have been built before a browser sign-in completes.
        /// </summary>
        private ClientSecrets GetClientSecrets()
        {
            if (m_ClientSecrets == null)
            {
                m_ClientSecrets = new ClientSecrets
                {
                    ClientId = m_strClientID,
                    ClientSecret = "YOUR_CLIENT_SECRET",
                };
            }
            return (m_ClientSecrets);
        }

        // The flow's token address is fixed by its initializer's constructor; this one takes it from the settings.
        private class TokenEndpointInitializer : GoogleAuthorizationCodeFlow.Initializer
        {
            /// <summary>
            /// Passes the library's standard authorization and revoke addresses unchanged and
            /// substitutes only the token address.
            /// </summary>
            internal TokenEndpointInitializer(string tokenServerUrl)
                : base(GoogleAuthConsts.OidcAuthorizationUrl, tokenServerUrl, GoogleAuthConsts.RevokeTokenUrl)
            {
            }
        }

        /// <summary>
        /// Builds a new credential when there is none, or when the current one has no refresh
        /// token, seeding it from m_accToken and m_refToken. A credential without a refresh token
        /// is therefore replaced on every call, which is why SetAccessCode keeps one reference.
        /// Both requested scopes cover managing the account and uploading.
        /// </summary>
        private UserCredential GetUserCredentials()
        {
            if ((m_OAuth2Credentials == null) || ((m_OAuth2Credentials != null) && (string.IsNullOrEmpty(m_OAuth2Credentials.Token.RefreshToken))))
            {
                var initializer = new TokenEndpointInitializer(tokenEndpoint)
                {
                    ClientSecrets = GetClientSecrets(),
                    Scopes = new[] { YouTubeService.Scope.YoutubeForceSsl, YouTubeService.Scope.YoutubeUpload }
                };

                var flow = new GoogleAuthorizationCodeFlow(initializer);
                TokenResponse tokenResponse = new TokenResponse();
                tokenResponse.AccessToken = (m_accToken);
                tokenResponse.RefreshToken = (m_refToken);

                m_OAuth2Credentials = new UserCredential(flow, m_UserName, tokenResponse);
            }
            return m_OAuth2Credentials;
        }

        /// <summary>
        /// Three steps: reload a refresh token from disk if the credential has none, refresh the
        /// access token if it exists but has expired, then report valid only if an access token is
        /// present. Any exception, including a failed refresh or channel lookup, yields false. It
        /// never sets m_bLoggedIn to false.
        /// </summary>
        private bool ValidateAccessToken()
        {
            bool bVAlidToken = false;
            try
            {
                // LoadRefreshToken sets m_refToken, so the next GetUserCredentials call rebuilds
                // the credential already seeded with it. The assignment then stores the same value
                // and UpdateAccessToken fetches a fresh access token.
                if (string.IsNullOrEmpty(GetUserCredentials().Token.RefreshToken))
                {
                    // Get from disk
                    m_refToken = LoadRefreshToken();
                    if (string.IsNullOrEmpty(m_refToken) == false)
                    {
                       GetUserCredentials().Token.RefreshToken = m_refToken;
                        UpdateAccessToken(true);
                    }                    
                }

                // A credential that has never held an access token is skipped here, so only an
                // expired one triggers a refresh.
                if (GetUserCredentials().Token.AccessToken != null)
                {
                    if ((GetUserCredentials().Token.IsExpired(SystemClock.Default)))
                    {
                        UpdateAccessToken(true);
                    }
                }

                if (string.IsNullOrEmpty(GetUserCredentials().Token.AccessToken)  == false)
                {
                    bVAlidToken = true;
                }
            }
            catch (Exception )
            {
                bVAlidToken = false;
            }
            return (bVAlidToken);
        }

        /// <summary>
        /// Upgrades the settings once when they are flagged, then base64-decodes and decrypts the
        /// stored value. A token is accepted only when the text after the delimiter equals the
        /// current Windows account name and the delimiter is not at position 0. Example: "abc" +
        /// delimiter + account gives position 3 and token "abc". Any failure returns an empty
        /// string.
        /// </summary>
        private string LoadRefreshToken()
        {
            m_refToken = "";
            try
            {
                if (Properties.Settings.Default.UpgradeRequired == true)
                {
                    Properties.Settings.Default.Upgrade();
                    Properties.Settings.Default.UpgradeRequired = false;
                    Properties.Settings.Default.Save();
                }

                 string strTokens = "";

                CryptoService.DecryptData(Convert.FromBase64String(Properties.Settings.Default.RefreshToken), out strTokens);
                int nDelimLen = m_strTokenDelimiter.Length;
                int nDelimPos = strTokens.IndexOf(m_strTokenDelimiter);
                // Storing an empty token puts the delimiter at position 0, so this test rejects it
                // and Logout's cleared value reads back as no token.
                if ((nDelimPos > 0) && (strTokens.Substring(nDelimPos + nDelimLen) == System.Security.Principal.WindowsIdentity.GetCurrent().Name))
                {
                    m_refToken = strTokens.Substring(0, nDelimPos);
                }
            }
            catch(Exception )
            {
            }

            return (m_refToken);
        }

        /// <summary>
        /// Sets m_refToken, appends the delimiter and Windows account name, encrypts the result and
        /// saves it as base64 together with the keep-signed-in flag. Errors are ignored, so a
        /// failed save leaves the previous setting in place.
        /// </summary>
        private void StoreRefreshToken(string refToken)
        {
            m_refToken = refToken;

            try
            {
                // Encrypt and store
                byte[] encryptedData = null;
                string userName = System.Security.Principal.WindowsIdentity.GetCurrent().Name;
                CryptoService.EncryptData(m_refToken + m_strTokenDelimiter + userName, out encryptedData);
                Properties.Settings.Default.RefreshToken = Convert.ToBase64String(encryptedData);
                Properties.Settings.Default.KeepMeSignedIn = m_bKeepMeSignedIn;
                Properties.Settings.Default.Save();
            }
            catch (Exception )
            {
            }
        }

        /// <summary>
        /// Builds a new service on each call. While signed in it authorizes with the user
        /// credential, which also refreshes tokens. Otherwise it uses only the API key, which is
        /// enough for the read-only search and list calls. Construction errors show a message box
        /// and return null.
        /// </summary>
        private YouTubeService GetYouTubeService()
        {
            YouTubeService youtubeService = null;
            try
            {
                if (m_bLoggedIn == true)
                {
                    youtubeService = new YouTubeService(new BaseClientService.Initializer()
                    {
                        GZipEnabled = true,
                        HttpClientInitializer = GetUserCredentials(),
                        ApplicationName = m_application
                    });
                }
                else
                {
                    youtubeService = new YouTubeService(new BaseClientService.Initializer()
                    {
                        GZipEnabled = true,
                        ApiKey = m_YTAPIKey,
                        ApplicationName = m_application
                    });
                }
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
            }
            return (youtubeService);
        }

        /// <summary>
        /// Optionally refreshes the token synchronously, blocking on the result, then marks the
        /// user signed in and copies the refresh token back. m_bLoggedIn must be true before the
        /// channel request so GetYouTubeService uses the credential. Both names take the first
        /// channel's title, and failures propagate to the caller.
        /// </summary>
        private void UpdateAccessToken(bool bRefreshToken)
        {
            if (bRefreshToken == true)
            {
                var result = GetUserCredentials().RefreshTokenAsync(CancellationToken.None).Result;
            }
            m_bLoggedIn = true;
            m_refToken = GetUserCredentials().Token.RefreshToken;

            ChannelsResource.ListRequest ChannelReq = GetYouTubeService().Channels.List("id,snippet");
            ChannelReq.Mine = true;
            var response = (ChannelReq).Execute();
            if ((response != null) && (response.Items.Count != 0))
            {
                m_UserFullName = (response.Items[0].Snippet.Title);
                m_UserName = (response.Items[0].Snippet.Title);
            }
            else
            {
                m_UserFullName = m_UserName;
            }
        }

        [ComVisible(true)]
        public void GetYouTubeClientID(ref object strClientID)
        {
            strClientID = m_strClientID;
        }

        /// <summary>
        /// True only for code 10, the value reserved for an account with no linked channel.
        /// </summary>
        [ComVisible(true)]
        public bool IsLoginErrorDuetoNonLinkedYouTubeAccount(int nErr)
        {
            if (Error_NoLinkedYouTubeAccount == nErr)
            {
                return (true);
            }
            return false;
        }

        /// <summary>
        /// Exchanges the pasted code for tokens using the same redirect value as the authorization
        /// URL, then loads the channel name without another refresh. Any failure shows the message
        /// and returns Error_GenericError.
        /// </summary>
        [ComVisible(true)]
        public int SetAccessCode(string strAccessCode)
        {
            try
            {
                // One credential: a second GetUserCredentials() call would replace the one the token is set on.
                UserCredential credentials = GetUserCredentials();
                credentials.Token = credentials.Flow.ExchangeCodeForTokenAsync("", strAccessCode,
                        m_strRedirectUri, CancellationToken.None).Result;

                UpdateAccessToken(false);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
                return Error_GenericError;
            }
            return Error_NoError;
        }

        /// <summary>
        /// Ignores its arguments and returns Error_NoError; sign-in happens through GetAuthURL with
        /// SetAccessCode, or through RedirectTobrowser.
        /// </summary>
        [ComVisible(true)]
        public int Login(string strUserName, string strPassword, bool bKeepLoggedIn)
        {
            return Error_NoError;
        }

        /// <summary>
        /// Clears the names, saves an empty refresh token and drops the credential, so the next
        /// GetUserCredentials call builds a fresh one from the token fields.
        /// </summary>
        [ComVisible(true)]
        public int Logout()
        {
            m_bLoggedIn = false;
            m_UserName = "";
            m_UserFullName = "";
            StoreRefreshToken("");
            m_OAuth2Credentials = null;
            return Error_NoError;
        }

        /// <summary>
        /// Validates first, which may reload or refresh tokens and set m_bLoggedIn. Returns 1 with
        /// both names when signed in, and 0 with the names untouched otherwise.
        /// </summary>
        [ComVisible(true)]
        public int IsLoggedIn(ref bool bLoggedIn, ref object strUserName, ref object strUserFullName)
        {
            ValidateAccessToken();
            bLoggedIn = m_bLoggedIn;
            if (m_bLoggedIn == true)
            {
                strUserName = m_UserName;
                strUserFullName = m_UserFullName;
                return (1);
            }
            return Error_NoError;
        }

        // In the event of progress update, track progress
        void OnProgress(IUploadProgress progress)
        {
            switch (progress.Status)
            {
                case UploadStatus.Uploading:
                    if (progress.BytesSent == 0)
                    {
                        m_nUploadProgress = 0;
                    }
                    else if (m_lVidSize != 0)
                    {
                        m_nUploadProgress = (progress.BytesSent / (m_lVidSize / 100));
                    }
                    else
                    {
                        m_nUploadProgress = 0;
                    }
                    break;
                case UploadStatus.Failed:
                    {
                        m_bUploadFailed = true;
                        m_bUploadComplete = true;
                        // Close the stream
                        if (m_fileStream != null)
                        {
                            m_fileStream.Close();
                            m_fileStream = null;
                        }
                    }
                    break;
            }
        }

        // In the event of completion, track final state
        void OnDone(Video video)
        {
            m_strVidUrl = m_urlPrefix + video.Id;
            m_bUploadComplete = true;
            // Close the stream
            if (m_fileStream != null)
            {
                m_fileStream.Close();
                m_fileStream = null;
            }
        }

        /// <summary>
        /// Returns 1 when no valid token exists; otherwise it starts a resumable upload and returns
        /// 0 at once without waiting. Title and description are set only when non-empty. Tags are
        /// the caller's non-empty entries followed by the fixed upload tags. The caller polls
        /// GetProgress for the outcome.
        /// </summary>
        [ComVisible(true)]
        public int Upload(string strFileName, ref object[] strTags, string strDesc, string strKeyword, string strPrivate, string strTitle, string strFeaturedVidTag)
        {
            if (ValidateAccessToken() == false)
            {
                return (1);

            }

            m_strVidUrl = "";

            List<string> tags = new List<string>();
            m_YTUploadVideo = new Video();
            m_YTUploadVideo.Snippet = new VideoSnippet();
            m_YTUploadVideo.Status = new VideoStatus();
            if (string.IsNullOrEmpty(strTitle) == false)
            {
                m_YTUploadVideo.Snippet.Title = strTitle;
            }
            if (string.IsNullOrEmpty(strDesc) == false)
            {
                m_YTUploadVideo.Snippet.Description = strDesc;
            }

            if (strTags != null)
            {
                ArrayList AllContexts = new ArrayList(strTags);
                foreach (var tag in AllContexts)
                {
                    if (string.IsNullOrEmpty((string)tag) == false)
                    {
                        tags.Add((string)tag);
                    }
                }
            }

            // Add Solidege hash tags
            if (m_SEUploadTags != null)
            {
                foreach (var tag in m_SEUploadTags)
                {
                    if (string.IsNullOrEmpty(tag) == false)
                    {
                        tags.Add(tag);
                    }
                }
            }

            m_YTUploadVideo.Snippet.Tags = tags;
            m_YTUploadVideo.Snippet.CategoryId = "28";
            // Only the exact lowercase words private, public or unlisted set a privacy status; any
            // other value leaves it unset.
            if (strPrivate == "private")
            {
                m_YTUploadVideo.Status.PrivacyStatus = "private";
            }
            else
            if (strPrivate == "public")
            {
                m_YTUploadVideo.Status.PrivacyStatus = "public";
            }
            else
            if (strPrivate == "unlisted")
            {
                m_YTUploadVideo.Status.PrivacyStatus = "unlisted";
            }

            YouTubeService youtubeService = GetYouTubeService();
            // The stream stays open after Upload returns and is closed by OnDone or by a failed
            // progress report.
            m_fileStream = new FileStream(strFileName, FileMode.Open);
            m_cts = new CancellationTokenSource();
            m_lVidSize = m_fileStream.Length;
            var videosInsertRequest = youtubeService.Videos.Insert(m_YTUploadVideo, "snippet,status", m_fileStream, "video/*");
            videosInsertRequest.ProgressChanged += OnProgress;
            videosInsertRequest.ResponseReceived += OnDone;

            // Sends 1,048,576 bytes per request, a multiple of the library's 256 KiB minimum
            // chunk, so progress advances one chunk at a time.
            videosInsertRequest.ChunkSize = 1024 * 1024;
            // The status is reset before the upload starts so that early callbacks are not
            // overwritten afterwards.
            m_nUploadProgress = 0;
            m_bUploadComplete = false;
            m_bUploadFailed = false;
            // The returned task is not awaited; results arrive only through the two handlers
            // above.
            videosInsertRequest.UploadAsync(m_cts.Token);
            return Error_NoError;
        }

        [ComVisible(true)]
        public int Search(string strTag)
        {
            return (4);
        }

        /// <summary>
        /// Copies the upload status into the caller's variables; the progress value is boxed as a
        /// long.
        /// </summary>
        [ComVisible(true)]
        public int GetProgress(ref object nProgress, ref bool bComplete, ref object strUrl, ref bool bFailed)
        {
            nProgress = m_nUploadProgress;
            bComplete = m_bUploadComplete;
            bFailed = m_bUploadFailed;
            strUrl = m_strVidUrl;

            return Error_NoError;
        }

        /// <summary>
        /// Must follow Upload, which creates m_cts. Cancelling stops the pending upload requests.
        /// </summary>
        [ComVisible(true)]
        public int CancelUpload()
        {
            m_cts.Cancel();
            m_cts.Dispose();
            return Error_NoError;
        }

        /// <summary>
        /// A missing key is ignored, and an exception when no comments were ever fetched is caught,
        /// so the result is always Error_NoError.
        /// </summary>
        [ComVisible(true)]
        public int RemoveCachedComment(string strVidID)
        {
            try
            {
                m_mapVidIDToComments.Remove(strVidID);
            }
            catch (Exception )
            {
            }
            return (Error_NoError);
        }

        /// <summary>
        /// Returns 1 without a valid token. Otherwise the rating request runs synchronously and any
        /// service error propagates to the caller as an exception. AddDislike below works the same
        /// way.
        /// </summary>
        [ComVisible(true)]
        public int AddLike(string strVideoID)
        {
            YouTubeService youtubeService;

            if (ValidateAccessToken() == false)
            {
                return (1);

            }

            // Update video rating
            youtubeService = GetYouTubeService();
            youtubeService.Videos.Rate(strVideoID, VideosResource.RateRequest.RatingEnum.Like).Execute();

            return (Error_NoError);
        }

        [ComVisible(true)]
        public int AddDislike(string strVideoID)
        {
            YouTubeService youtubeService;

            if (ValidateAccessToken() == false)
            {
                return (1);

            }

            // Update video rating
            youtubeService = GetYouTubeService();
            youtubeService.Videos.Rate(strVideoID, VideosResource.RateRequest.RatingEnum.Dislike).Execute();

            return (Error_NoError);
        }

        /// <summary>
        /// Sends an abuse report with a fixed reason ID. Returns 1 without a valid token; service
        /// errors propagate.
        /// </summary>
        [ComVisible(true)]
        public int FlagAsInappropriate(string strVideoID)
        {
            if (ValidateAccessToken() == false)
            {
                return (1);

            }

            YouTubeService youtubeService = GetYouTubeService();
            VideoAbuseReport abuseReport = new VideoAbuseReport();
            abuseReport.VideoId = strVideoID;
            abuseReport.ReasonId = "S";
            youtubeService.Videos.ReportAbuse(abuseReport).Execute();

            return (Error_NoError);
        }

        /// <summary>
        /// Posts a new top-level comment thread on the video. Returns 0 when the service returns
        /// the created thread, and 1 when the token is invalid or the insert throws.
        /// </summary>
        [ComVisible(true)]
        public int PostComment(string strVideoID, string strComment)
        {
            if (ValidateAccessToken() == false)
            {
                return (1);

            }

            var youtubeService = GetYouTubeService();
            var commentThread = new CommentThread();
            commentThread.Snippet = new CommentThreadSnippet();
            commentThread.Snippet.VideoId = strVideoID;
            commentThread.Snippet.TopLevelComment = new Comment();
            commentThread.Snippet.TopLevelComment.Snippet = new CommentSnippet();
            commentThread.Snippet.TopLevelComment.Snippet.TextOriginal = strComment;

            CommentThread result = null;
            try
            {
                result = youtubeService.CommentThreads.Insert(commentThread, "snippet").Execute();
            }
            catch (Exception )
            {
                result = null;
            }

            if (result != null)
            {
                return (Error_NoError);
            }

            return (1);
        }

        /// <summary>
        /// Returns 0 for an empty ID. Otherwise returns 1 with the fixed pair "Comments",
        /// "Allowed"; the ID is not otherwise used.
        /// </summary>
        [ComVisible(true)]
        public int GetAdditionalVideoData(string strVidID, ref object[] pVideoData)
        {
            if (string.IsNullOrEmpty(strVidID))
            {
                return 0;
            }

            ArrayList param = new ArrayList();
            param.Add("Comments");
            param.Add("Allowed");
            pVideoData = param.ToArray();
            return 1;
        }

        /// <summary>
        /// Always appends exactly three entries: text, author and date in "MMM d, yyyy" form. Each
        /// entry has its own fallback to an empty string, so callers can split the flat list into
        /// fixed triples.
        /// </summary>
        private void ReadComment(Comment comment, ref ArrayList CommentData)
        {
            try
            {
                CommentData.Add(comment.Snippet.TextDisplay);
            }
            catch (Exception )
            { 
                CommentData.Add("");
            }
            try
            {
                CommentData.Add(comment.Snippet.AuthorDisplayName);
            }
            catch (Exception )
            { 
                CommentData.Add("");
            }
            try
            {
                CommentData.Add(string.Format("{0:MMM d, yyyy}", comment.Snippet.UpdatedAt));
            }
            catch (Exception )
            { 
                CommentData.Add("");
            }
        }

        /// <summary>
        /// Without bRefresh it continues from the cached page's next token; with bRefresh, or for
        /// an uncached video, it fetches the first page. Each thread becomes one array: a comment
        /// triple, then, if there are replies, a start marker, reply triples and an end marker. A
        /// thread with two replies gives 3 + 1 + 6 + 1 = 11 entries. Returns 1 when no further page
        /// exists, 0 when more remain.
        /// </summary>
        [ComVisible(true)]
        public int GetComments(string strVidID, bool bRefresh, ref object[] pCommentsData)
        {
            if (m_mapVidIDToComments == null)

            {
                m_mapVidIDToComments = new Dictionary<string, CommentThreadListResponse>();
            }

            YouTubeService youtubeService = GetYouTubeService();
            CommentThreadListResponse commentsListResponse = null;
            CommentThreadsResource.ListRequest commentThreadsRequest;
            commentThreadsRequest = youtubeService.CommentThreads.List("id,snippet,replies");
            commentThreadsRequest.VideoId = strVidID;

            ArrayList commenets = new ArrayList();

            try
            {
                if (bRefresh == false)
                {
                    // An uncached video throws KeyNotFoundException here and falls through to the
                    // first page. If the cached page was the last one, its null token also makes
                    // the request fetch the first page again.
                    commentsListResponse = m_mapVidIDToComments[strVidID];
                    commentThreadsRequest.PageToken = (commentsListResponse.NextPageToken);
                    // Cleared so the request below runs with the page token that was just set.
                    commentsListResponse = null;
                }
            }
            catch (Exception )
            {
                commentsListResponse = null;
            }
            if (commentsListResponse == null)
            {
                commentsListResponse = commentThreadsRequest.Execute();
                try
                {
                    // The new page replaces the cached one, so the next non-refresh call moves one
                    // page further.
                    m_mapVidIDToComments[strVidID] = commentsListResponse;
                }
                catch (Exception )
                {
                }
            }

            int i = 0;
            int j = 0;
            j = 0;
            if (commentsListResponse != null)
            {
                try
                {
                    // A thread whose element cannot be read is skipped without adding a row, so
                    // the output can hold fewer arrays than the page has items.
                    for (i = 0; i < commentsListResponse.Items.Count; i++)
                    {
                        CommentThread item = null;
                        try
                        {
                            item = commentsListResponse.Items.ElementAt(j);
                        }
                        catch (Exception ex1)
                        {
                            string s1 = ex1.Message;
                        }
                        j++;
                        ArrayList CommentData = new ArrayList();
                        if (item != null)
                        {
                            // Read top level comment
                            ReadComment(item.Snippet.TopLevelComment, ref CommentData);
                            // Check if we have any replies for top level comment
                            if (item.Replies != null)
                            {
                                // Mark start of replies
                                CommentData.Add("###ReplStart###SE");
                                // Read replies
                                foreach (Comment comment in item.Replies.Comments)
                                {
                                    ReadComment(comment, ref CommentData);
                                }
                                // Mark end of replies
                                CommentData.Add("###Repl###SE");
                            }
                            try
                            {
                                commenets.Add(CommentData.ToArray());
                            }
                            catch (Exception )
                            {
                                commenets.Add("");
                            }
                        }
                    }
                }
                catch (Exception ex2)
                {
                    string s2 = ex2.Message;
                }
            }

            pCommentsData = commenets.ToArray();

            if (string.IsNullOrEmpty(commentsListResponse.NextPageToken))
            {
                return (1);
            }
            return (Error_NoError);
        }

        /// <summary>
        /// Runs only when the last page has a next token; otherwise pVidData and bHasMore are left
        /// unchanged. It reuses the same request object, so every filter from SearchVideos still
        /// applies.
        /// </summary>
        [ComVisible(true)]
        public int GetNext(ref object[] pVidData, ref bool bHasMore)
        {
            if (m_searchListResponse.NextPageToken != null)
            {
                // Page forward
                m_SearchListRequest.PageToken = m_searchListResponse.NextPageToken;
                // Execute
                m_searchListResponse = m_SearchListRequest.Execute();
                ArrayList Videos = new ArrayList();
                GetResults(ref m_searchListResponse, ref Videos);
                pVidData = Videos.ToArray();
                if (m_searchListResponse.NextPageToken != null)
                {
                    bHasMore = true;
                }
                else
                {
                    bHasMore = false;
                }
            }
            return (Error_NoError);
        }

        /// <summary>
        /// Returns 1 when the page just fetched is the first one, meaning it has no previous token,
        /// and 0 when earlier pages remain. Returns 0 with nothing changed when already at the
        /// start.
        /// </summary>
        [ComVisible(true)]
        public int GetPrev(ref object[] pVidData)
        {
            if (m_searchListResponse.PrevPageToken != null)
            {
                // Page back
                m_SearchListRequest.PageToken = m_searchListResponse.PrevPageToken;
                // Execute
                m_searchListResponse = m_SearchListRequest.Execute();
                ArrayList Videos = new ArrayList();
                GetResults(ref m_searchListResponse, ref Videos);
                pVidData = Videos.ToArray();
                if (m_searchListResponse.PrevPageToken != null)
                {
                    return (Error_NoError);
                }
                else
                {
                    return (1);
                }
            }
            else
            {
                return (Error_NoError);
            }
        }

        /// <summary>
        /// Appends one row of eight strings in a fixed order: thumbnail, ID, title, views, author,
        /// likes, dislikes, watch link. Callers on the COM side read the fields by position.
        /// </summary>
        private void AddVideoData(ref ArrayList Videos, string strThumbnail, string strVideoID,
            string strTitle, string strViews, string strAuthor, string strLikes, string strDisLikes)
        {
            ArrayList param = new ArrayList();
            try { param.Add(strThumbnail); } catch (Exception ) { param.Add(""); }
            try { param.Add(strVideoID); } catch (Exception ) { param.Add(""); }
            try { param.Add(strTitle); } catch (Exception ) { param.Add(""); }
            try { param.Add(strViews); } catch (Exception ) { param.Add("0"); }
            try { param.Add(strAuthor); } catch (Exception ) { param.Add(""); }
            try { param.Add(strLikes); } catch (Exception ) { param.Add("0"); }
            try { param.Add(strDisLikes); } catch (Exception ) { param.Add("0"); }
            try { param.Add(m_urlPrefix + strVideoID); } catch (Exception ) { param.Add(""); }
            try { Videos.Add(param.ToArray()); } catch (Exception ) { param.Add(""); }
        }

        /// <summary>
        /// Fetches statistics for a comma-separated ID list in one request, adding the snippet part
        /// only when an author name is wanted. Returns null for an empty list or on error, which is
        /// also shown in a message box.
        /// </summary>
        private VideoListResponse GetVideosStats(string strVideoIDs, bool bGetAuthor)
        {
            VideoListResponse listResponseVideos = null;
            if (string.IsNullOrEmpty(strVideoIDs) == false)
            {
                try
                {
                    string strPart = "id,statistics";
                    if (bGetAuthor == true)
                    {
                        strPart += ",snippet"; // For author
                    }
                    YouTubeService youtubeService;
                    youtubeService = GetYouTubeService();

                    VideosResource.ListRequest ApiEvaluation = youtubeService.Videos.List(strPart);
                    ApiEvaluation.Id = strVideoIDs;
                    listResponseVideos = ApiEvaluation.Execute();
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message);
                }
            }
            return (listResponseVideos);
        }

        /// <summary>
        /// Fills the counts from the item whose ID matches; a count the service leaves out becomes
        /// an empty string through the nullable ToString. The author is replaced only when the
        /// caller's value is empty and the item has a snippet. With no match, every output stays as
        /// passed in.
        /// </summary>
        private void GetVideoStats(ref VideoListResponse videoStatsResp, string videoID,
            ref string strLikes, ref string strDislikes, ref string strViews, ref string strAuthor)
        {
            // Only use if unavailable
            if ((videoStatsResp != null) && (videoStatsResp.Items.Count > 0))
            {
                foreach (var stats in videoStatsResp.Items)
                {
                    if (string.Compare(stats.Id, videoID) == 0)
                    {
                        strDislikes = stats.Statistics.DislikeCount.ToString();
                        strLikes = stats.Statistics.LikeCount.ToString();
                        strViews = stats.Statistics.ViewCount.ToString();
                        if ((!string.IsNullOrEmpty(strAuthor)) || (stats.Snippet == null))
                            break;
                        strAuthor = stats.Snippet.ChannelTitle;
                        break;
                    }
                }
            }
        }

        /// <summary>
        /// Joins the page's video IDs, e.g. a, b and c into "a,b,c", fetches their statistics in a
        /// single call, then appends one row per search result. The search snippet's channel title
        /// is used as author unless it is empty. Always returns 0, and does nothing for an empty
        /// page.
        /// </summary>
        private int GetResults(ref SearchListResponse srchListResponse, ref ArrayList Videos)
        {
            if (srchListResponse.Items.Count > 0)
            {
                string strVideoIDs = "";
                // Info about videos
                VideoListResponse videosListResponse = null;
                foreach (var searchResult in srchListResponse.Items)
                {
                    if (string.IsNullOrEmpty(strVideoIDs) == false)
                    {
                        strVideoIDs += ",";
                    }
                    strVideoIDs += (searchResult.Id.VideoId);
                }
                if (string.IsNullOrEmpty(strVideoIDs) == false)
                {
                    videosListResponse = GetVideosStats(strVideoIDs, true);
                }

                // Display videos
                foreach (var searchResult in srchListResponse.Items)
                {
                    string strLikes = "";
                    string strDislikes = "";
                    string strViews = "";
                    string strAuthor = searchResult.Snippet.ChannelTitle;
                    GetVideoStats(ref videosListResponse, searchResult.Id.VideoId, ref strLikes, ref strDislikes, ref strViews, ref strAuthor);

                    AddVideoData(ref Videos, searchResult.Snippet.Thumbnails.Default__.Url, searchResult.Id.VideoId,
                        searchResult.Snippet.Title, strViews, strAuthor, strLikes, strDislikes);
                }
            }

            return 0;
        }

        /// <summary>
        /// Fetches a fixed list of three videos in one request and appends a row for each with
        /// statistics from the same response.
        /// </summary>
        private int GetHardcodedVideos(ref ArrayList pVidData, ref bool bHasMore)
        {
            string strVideoIDs = "s-KYy-NktVI,0wODv6GbQPI,cCY5hhYc3NE";
            YouTubeService youtubeService;
            youtubeService = GetYouTubeService();

            VideosResource.ListRequest Videosrslt = youtubeService.Videos.List("id,statistics,snippet");
            if (Videosrslt != null)
            {
                Videosrslt.Id = strVideoIDs;

                VideoListResponse listResponseVideos = Videosrslt.Execute();

                if (listResponseVideos != null)
                {
                    foreach (Video video in listResponseVideos.Items)
                    {
                        AddVideoData(ref pVidData, video.Snippet.Thumbnails.Default__.Url, video.Id,
                            video.Snippet.Title, video.Statistics.ViewCount.ToString(), video.Snippet.ChannelTitle, video.Statistics.LikeCount.ToString(), video.Statistics.DislikeCount.ToString());
                    }
                }
            }
            return 0;
        }

        /// <summary>
        /// Lists the first page of a fixed playlist, fetches statistics for its videos in one call
        /// and appends a row per item. Author names come from the playlist items, so the statistics
        /// request skips the snippet. bHasMore is left as the caller passed it.
        /// </summary>
        private int GetFeaturedVideos(ref ArrayList pVidData, ref bool bHasMore)
        {
            YouTubeService youtubeService;
            youtubeService = GetYouTubeService();

            PlaylistItemsResource.ListRequest playlistItemsRequest = youtubeService.PlaylistItems.List("snippet");
            if (playlistItemsRequest != null)
            {
                playlistItemsRequest.PlaylistId = "PL1m1vu8_quoA-xP7685EbdBRgEbZio_wm";

                PlaylistItemListResponse listResponse = playlistItemsRequest.Execute();

                if (listResponse != null)
                {
                    string strVideoIDs = "";
                    // Info about videos
                    VideoListResponse videoStatsResp = null;
                    foreach (PlaylistItem playlistItem in listResponse.Items)
                    {
                        if (string.IsNullOrEmpty(strVideoIDs) == false)
                        {
                            strVideoIDs += ",";
                        }
                        strVideoIDs += (playlistItem.Snippet.ResourceId.VideoId);
                    }
                    if (string.IsNullOrEmpty(strVideoIDs) == false)
                    {
                        videoStatsResp = GetVideosStats(strVideoIDs, false);
                    }

                    // Display videos
                    foreach (PlaylistItem playlistItem in listResponse.Items)
                    {
                        string strLikes = "";
                        string strDislikes = "";
                        string strViews = "";
                        string strAuthor = "";
                        GetVideoStats(ref videoStatsResp, playlistItem.Snippet.ResourceId.VideoId, ref strLikes, ref strDislikes, ref strViews, ref strAuthor);

                        AddVideoData(ref pVidData, playlistItem.Snippet.Thumbnails.Default__.Url, playlistItem.Snippet.ResourceId.VideoId,
                            playlistItem.Snippet.Title, strViews, playlistItem.Snippet.ChannelTitle, strLikes, strDislikes);

                    }
                }
            }
            return 0;

        }

        /// <summary>
        /// With an empty featured tag it runs a filtered search and stores the request and response
        /// for GetNext and GetPrev; otherwise it returns the fixed playlist's rows. View-count
        /// order overrides rating order when both are set. bHasMore reports whether a next page
        /// exists. A failed search shows a message box and returns Error_GenericError.
        /// </summary>
        [ComVisible(true)]
        public int SearchVideos(string strKey, ref object[] pVidData, ref bool bHasMore, string strFeaturedVidTag, bool bQuality, bool bRating, bool bViewCount, bool bUploadedToday, bool bUpldWeek, bool bUpldMonth, bool bUpldFromSE)
        {
            DevLog log = DevLog.StartLog("SearchVideos");
            if (string.IsNullOrEmpty(strFeaturedVidTag) == true)
            {
                // Create the search query options
                string strQuery = "";
                YouTubeService youtubeService;
                youtubeService = GetYouTubeService();
                m_SearchListRequest = youtubeService.Search.List("snippet");
                m_SearchListRequest.Type = "video";
                if (bQuality == true)
                {
                    m_SearchListRequest.VideoDefinition = SearchResource.ListRequest.VideoDefinitionEnum.High;
                }
                if (bRating == true)
                {
                    m_SearchListRequest.Order = SearchResource.ListRequest.OrderEnum.Rating;
                }
                if (bViewCount == true)
                {
                    m_SearchListRequest.Order = SearchResource.ListRequest.OrderEnum.ViewCount;
                }
                // Today's local midnight is the base: the month filter goes back 30 days and the
                // week filter 7. Only the first set flag among month, week and today is applied.
                DateTime timenow = DateTime.Today;
                if (bUpldMonth == true)
                {
                    timenow = timenow.AddDays(-30);
                    m_SearchListRequest.PublishedAfter = timenow;
                }
                else if (bUpldWeek == true)
                {
                    timenow = timenow.AddDays(-7);
                    m_SearchListRequest.PublishedAfter = timenow;
                }
                else if (bUploadedToday == true)
                {
                    m_SearchListRequest.PublishedAfter = timenow;
                }

                strQuery = strKey;
                // Add/append Solidege tags
                if (m_SESearchTags != null)
                {
                    foreach (var tag in m_SESearchTags)
                    {
                        if (string.IsNullOrEmpty(strQuery) == false)
                        {
                            strQuery += ",";
                        }
                        strQuery += tag;
                    }
                }

                m_SearchListRequest.Q = strQuery;
                m_SearchListRequest.SafeSearch = SearchResource.ListRequest.SafeSearchEnum.Strict;
                m_SearchListRequest.MaxResults = (long)m_iPageSize;
                // Limits results to videos uploaded through this application's developer
                // credentials.
                if (bUpldFromSE == true)
                {
                    m_SearchListRequest.ForDeveloper = true;
                }

                try
                {
                    // Call the search.list method to retrieve results matching the specified query term.
                    m_searchListResponse = (m_SearchListRequest).Execute();
                }
                catch (Exception ex)
                {
                    System.Windows.Forms.MessageBox.Show(ex.Message);
                    log.EndLog("SearchVideos");
                    return (Error_GenericError);
                }

                ArrayList Videos = new ArrayList();
                GetResults(ref m_searchListResponse, ref Videos);
                if (m_searchListResponse.NextPageToken != null)
                {
                    bHasMore = true;
                }
                else
                {
                    bHasMore = false;
                }
                pVidData = Videos.ToArray();
            }
            else
            {
                ArrayList Videos = new ArrayList();
                GetFeaturedVideos(ref Videos, ref bHasMore);
                pVidData = Videos.ToArray();
            }

            log.EndLog("SearchVideos");
            return (Error_NoError);
        }

        #endregion OAuth2

        #region Recording

        /// <summary>
        /// Changes only the in-memory flag; it is written to the settings at the next
        /// StoreRefreshToken, including the one in the finalizer.
        /// </summary>
        [ComVisible(true)]
        public void SetKeepMeSignedIn(bool bKeepSignedIn)
        {
            m_bKeepMeSignedIn = bKeepSignedIn;
        }

        [ComVisible(true)]
        public bool GetKeepMeSignedIn()
        {
            return m_bKeepMeSignedIn;
        }

        /// <summary>
        /// True only while the last launched recorder process is still alive.
        /// </summary>
        private bool IsRecordingProcRunning()
        {
            if ((m_proc != null) && (m_proc.HasExited == false))
            {
                return (true);
            }
            return (false);
        }

        /// <summary>
        /// Starts the recorder only when none is running, incrementing the instance number first so
        /// the new process gets a fresh pipe name. The name is the first argument and the log
        /// folder, when set, follows in quotes. Every later message uses m_pipeName plus the
        /// current instance, so the two must not change between launch and use.
        /// </summary>
        private int StartRecordingExe()
        {
            if (IsRecordingProcRunning() == false)
            {
                string encoderExePath = "SERecordWrapper.exe";
                encoderExePath = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, encoderExePath);
                ProcessStartInfo processInfo = new ProcessStartInfo();
                m_pipeInstance++;
                processInfo.Arguments = m_pipeName + m_pipeInstance;
                if (string.IsNullOrEmpty(m_LogFileDir) == false)
                {
                    processInfo.Arguments += " " + "\"" + m_LogFileDir + Path.DirectorySeparatorChar + "\"";
                }
                processInfo.FileName = encoderExePath;
                processInfo.WindowStyle = ProcessWindowStyle.Hidden;
                processInfo.CreateNoWindow = false;
                m_proc = Process.Start(processInfo);
            }
            return (Error_NoError);
        }

        // Message-mode pipes and WaitForPipeDrain exist on Windows only; elsewhere the recorder
        // closes its end after a reply, so a reply ends where the stream ends.
        private static readonly bool s_bMessagePipes = (Environment.OSVersion.Platform == PlatformID.Win32NT);

        /// <summary>
        /// Connect waits with no timeout until the recorder offers its pipe, then one text line is
        /// written and flushed. On Windows it waits until the recorder has read the line before
        /// closing. IO errors go only to the console, and the result is always Error_NoError.
        /// </summary>
        private int SendMessageToRecordingExe(string msg)
        {
            NamedPipeClientStream pipeClient = new NamedPipeClientStream(m_pipeName + m_pipeInstance);
            if (pipeClient != null)
            {
                try
                {
                    pipeClient.Connect();
                    var sw = new StreamWriter(pipeClient);
                    sw.WriteLine(msg);
                    sw.Flush();
                    if (s_bMessagePipes)
                        pipeClient.WaitForPipeDrain();
                    pipeClient.Close();
                }

                // This would happen if the recorder exe failed to start reading messages, 
                // or the message-loop broke, or the recorder app crashed.
                catch (System.IO.IOException e)
                {
                    Console.WriteLine("ERROR: {0}", e.Message);
                }
            }
            return (Error_NoError);
        }

        /// <summary>
        /// Sends one line and reads the reply in 10-byte reads through a UTF-8 decoder, which keeps
        /// a character split across two reads. A 25-byte reply takes reads of 10, 10 and 5. The
        /// reply "errInScreenCapture" tells the recorder to exit and sets err to 1. IO errors leave
        /// whatever text was read.
        /// </summary>
        private string GetMessageFromRecordingExe(string msg, ref int err)
        {
            err = Error_NoError;
            NamedPipeClientStream pipeClient = new NamedPipeClientStream(m_pipeName + m_pipeInstance);
            var sr = new StreamReader(pipeClient);
            var sw = new StreamWriter(pipeClient);
            string strReturn = "";

            if (pipeClient != null)
            {
                try
                {
                    pipeClient.Connect();
                    sw.WriteLine(msg);
                    sw.Flush();
                    if (s_bMessagePipes)
                        pipeClient.ReadMode = PipeTransmissionMode.Message;

                    byte[] inBuffer = new byte[10];
                    int bytesRead;
                    char[] sPipeMessage = new char[10];
                    Decoder decoder = Encoding.UTF8.GetDecoder();
                    strReturn = "";
                    do
                    {
                        bytesRead = pipeClient.Read(inBuffer, 0, inBuffer.Length);
                        int charLen = decoder.GetChars(inBuffer, 0, bytesRead, sPipeMessage, 0);
                        strReturn += new string(sPipeMessage, 0, charLen);
                    }
                    while (s_bMessagePipes ? !pipeClient.IsMessageComplete : bytesRead > 0);

                    decoder.Reset();
                    if (s_bMessagePipes)
                        pipeClient.WaitForPipeDrain();
                    pipeClient.Close();

                    if (strReturn.Equals("errInScreenCapture") == true)
                    {
                        SendMessageToRecordingExe("exit");
                        err = 1;
                    }
                }

                // This would happen if the recorder exe failed to start reading messages, 
                // or the message-loop broke, or the recorder app crashed.
                catch (System.IO.IOException e)
                {
                    Console.WriteLine("ERROR: {0}", e.Message);
                }
            }

            return (strReturn);
        }

        /// <summary>
        /// Ignores its arguments and returns 4.
        /// </summary>
        [ComVisible(true)]
        public int SetRecordingParameters(int resolution, string codec)
        {
            return (4);
        }

        /// <summary>
        /// Only launches the recorder; the file name is not sent. Launch errors are shown in a
        /// message box and still return Error_NoError.
        /// </summary>
        [ComVisible(true)]
        public int StartRecording(string videoFileName)
        {
            try
            {
                StartRecordingExe();
                return (Error_NoError);
            }
            catch (Exception ex)
            {
                System.Windows.Forms.MessageBox.Show(ex.Message);
                return (Error_NoError);
            }
        }

        /// <summary>
        /// Sends the recorder "STW|file|window|width|height|codec|audio". Fields are separated by
        /// '|', so a value containing that character shifts the fields that follow.
        /// </summary>
        [ComVisible(true)]
        public int StartRecordingWindow(string videoFileName, string captureWindowName, int nOutWidth, int nOutHeight,
         string strVideoCodecName, string strAudioInput)
        {
            StartRecordingExe();
            if (IsRecordingProcRunning() == true)
            {
                m_isRecInProgress = true;
                SendMessageToRecordingExe("STW|" +
                    videoFileName + "|" +
                    captureWindowName + "|" +
                    nOutWidth.ToString() + "|" +
                    nOutHeight.ToString() + "|" +
                    strVideoCodecName + "|" + strAudioInput);
            }
            return (4);
        }

        /// <summary>
        /// Shows the border, growing it by 10 on each side and drawing it red, then sends "STR|"
        /// with the file, the four edges, output size, codec and audio. For edges 100, 50, 900, 650
        /// the border spans 90, 40, 910, 660.
        /// </summary>
        [ComVisible(true)]
        public int StartRecordingRegion(string videoFileName, int left, int top, int right, int bottom,
          int nOutWidth, int nOutHeight, string strVideoCodecName, string strAudioInput)
        {
            StartRecordingExe();
            if (IsRecordingProcRunning() == true)
            {
                m_isRecInProgress = true;

                if(recordingBorder == null)
                {
                    recordingBorder = new SERecordingBorder();
                    recordingBorder.Show();
                    recordingBorder.setSize(left - Error_NoLinkedYouTubeAccount, top - Error_NoLinkedYouTubeAccount, right + Error_NoLinkedYouTubeAccount, bottom + Error_NoLinkedYouTubeAccount);
                }
                if (recordingBorder != null)
                {
                    recordingBorder.setSize(left - Error_NoLinkedYouTubeAccount, top - Error_NoLinkedYouTubeAccount, right + Error_NoLinkedYouTubeAccount, bottom + Error_NoLinkedYouTubeAccount);
                    recordingBorder.UpdateBorderWithRed();
                }

                SendMessageToRecordingExe("STR|" +
                    videoFileName + "|" +
                    left.ToString() + "|" +
                    top.ToString() + "|" +
                    right.ToString() + "|" +
                    bottom.ToString() + "|" +
                    nOutWidth.ToString() + "|" +
                    nOutHeight.ToString() + "|" +
                    strVideoCodecName + "|" + strAudioInput);
            }
            return (4);
        }

        /// <summary>
        /// Sends STOP and waits for the recorder's reply, which is read but not used. It then tells
        /// the recorder to exit and closes the border. Nothing happens when no recorder is running.
        /// </summary>
        [ComVisible(true)]
        public int StopRecording()
        {
            if (IsRecordingProcRunning() == true)
            {
                int err = Error_NoError;
                m_isRecInProgress = false;
                string strMessage = GetMessageFromRecordingExe("STOP|", ref err);
                SendMessageToRecordingExe("exit");

                if(recordingBorder != null)
                {
                    recordingBorder.Close();
                    recordingBorder = null;
                }
            }
            return (4);
        }

        /// <summary>
        /// Marks capture as paused and turns the border yellow, so DrawBorder may act again. The
        /// PAUSE command is sent even when no border exists.
        /// </summary>
        [ComVisible(true)]
        public int Pause()
        {
            if(recordingBorder != null)
            {
                m_isRecInProgress = false;
                recordingBorder.UpdateBorderWithYellow();
            }

            SendMessageToRecordingExe("PAUSE|");
            return (4);
        }

        /// <summary>
        /// Marks capture as running again and turns the border red, then sends RESUME.
        /// </summary>
        [ComVisible(true)]
        public int Resume()
        {
            if (recordingBorder != null)
            {
                m_isRecInProgress = true;
                recordingBorder.UpdateBorderWithRed();
            }

            SendMessageToRecordingExe("RESUME|");

            return (4);
        }

        /// <summary>
        /// For an existing file, returns its length in bytes as a single string element; for a
        /// missing file, size is left unchanged. Always returns 4.
        /// </summary>
        [ComVisible(true)]
        public int GetFileSize(string strTag, ref object[] size)
        {
            FileInfo f = new FileInfo(strTag);
            if (f.Exists)
            {
                double length = f.Length;
                ArrayList param = new ArrayList();
                param.Add(length.ToString());
                size = param.ToArray();
            }

            return (4);
        }

        /// <summary>
        /// Hides any border and lets the user pick a region in a modal selector. A region with zero
        /// width or height restores the old border and returns 0 without setting size. A valid one
        /// replaces the border with a new one padded by 10, returns the four edge strings and 4.
        /// </summary>
        [ComVisible(true)]
        public int GetRecordArea(ref object[] size)
        {
            if (recordingBorder != null)
            {
                recordingBorder.Hide();
            }
            RegionSelector regionselector = new RegionSelector();
            regionselector.ShowDialog();
            string strLeft = "";
            string strTop = "";
            string strRight = "";
            string strBottom = "";
            regionselector.GetSelRegion(ref strLeft, ref strTop, ref strRight, ref strBottom);
            if (IsAreaValid(Convert.ToInt32(strLeft), Convert.ToInt32(strTop),
                Convert.ToInt32(strRight), Convert.ToInt32(strBottom)) == false)
            {
                if (recordingBorder != null)
                {
                    recordingBorder.Show();
                }
                return (Error_NoError);
            }

            if (recordingBorder != null)
            {
                recordingBorder.Close();
                recordingBorder = null;
            }

            ArrayList param = new ArrayList();
            param.Add(strLeft);
            param.Add(strTop);
            param.Add(strRight);
            param.Add(strBottom);

            size = param.ToArray();

            int nLeft = 0;
            int nTop = 0;
            int nRight = 0;
            int nBottom = 0;

            // The old border was closed above, so the first test holds and a new border is drawn
            // whenever all four values parse.
            if ((recordingBorder == null) && 
                int.TryParse(strLeft, out nLeft) == true && 
                int.TryParse(strTop, out nTop) == true && 
                int.TryParse(strRight, out nRight) == true && 
                int.TryParse(strBottom, out nBottom) == true)
            {
                recordingBorder = new SERecordingBorder();
                recordingBorder.Show();
                recordingBorder.setSize(nLeft - Error_NoLinkedYouTubeAccount, nTop - Error_NoLinkedYouTubeAccount, nRight + Error_NoLinkedYouTubeAccount, nBottom + Error_NoLinkedYouTubeAccount);
            }

            return (4);
        }

        /// <summary>
        /// The reply is split on '|': the last piece is ignored, the one before it is the current
        /// device, and the rest form the list. "A|B|B|" gives four pieces; A and B are listed and B
        /// is current. Returns -1 when the recorder reports a capture error, and 4 otherwise.
        /// </summary>
        [ComVisible(true)]
        public int GetAudioDevices(ref object[] AudioIns, ref object CurrentAudioDevice)
        {
            StartRecordingExe();
            if (IsRecordingProcRunning() == true)
            {
                int err = Error_NoError;
                string strAudioDevice = GetMessageFromRecordingExe("GETAUDIOIN|", ref err);
                if (err == Error_GenericError)
                {
                    return -1;
                }

                string[] strList = strAudioDevice.Split(new char[] { '|' });
                ArrayList param = new ArrayList();
                int nCount = strList.Count();
                for (int i = 0; i < nCount - 1; i++)
                {
                    if (i == (nCount - 2))
                    {
                        CurrentAudioDevice = strList[i];
                        break;
                    }
                    param.Add(strList[i]);
                }

                AudioIns = param.ToArray();

            }

            return (4);
        }

        /// <summary>
        /// Parses the reply the same way as GetAudioDevices: pieces before the second-to-last form
        /// the list and that piece is the current codec. No error check is made on the reply.
        /// </summary>
        [ComVisible(true)]
        public int GetVideoCodecs(ref object[] VideoCodecs, ref object CurrentVideoCodec)
        {
            StartRecordingExe();
            if (IsRecordingProcRunning() == true)
            {
                int err = Error_NoError;
                string strCodecDevice = GetMessageFromRecordingExe("GETVIDEOCODECS|", ref err);
                string[] strList = strCodecDevice.Split(new char[] { '|' });

                ArrayList param = new ArrayList();
                int nCount = strList.Count();
                for (int i = 0; i < nCount - 1; i++)
                {
                    if (i == (nCount - 2))
                    {
                        CurrentVideoCodec = strList[i];
                        break;
                    }
                    param.Add(strList[i]);
                }

                VideoCodecs = param.ToArray();
            }

            return (4);
        }

        /// <summary>
        /// Launches the recorder if none is running and then asks it to exit.
        /// </summary>
        [ComVisible(true)]
        public int CleanUp()
        {
            StartRecordingExe();
            if (IsRecordingProcRunning() == true)
            {
                SendMessageToRecordingExe("exit|");
            }

            return (4);
        }

        /// <summary>
        /// Hides the border only while no capture is active, so a recording region stays outlined.
        /// </summary>
        [ComVisible(true)]
        public void ClearBorderIfDrawn()
        {
            if (m_isRecInProgress == false)
            {
                if (recordingBorder != null)
                {
                    recordingBorder.Hide();
                }
            }
        }

        /// <summary>
        /// Only a zero width or zero height is rejected; reversed edges still count as valid.
        /// </summary>
        private bool IsAreaValid(int left, int top, int right, int bottom)
        {
            bool bValidRegion = true;
            if (((left == right) || (top == bottom)))
            {
                bValidRegion = false;
            }
            return bValidRegion;
        }

        /// <summary>
        /// Acts only when no capture is active and the region is valid. It creates a border, or
        /// re-sizes and shows a hidden one; a border that is already visible keeps its current
        /// size.
        /// </summary>
        [ComVisible(true)]
        public void DrawBorder(int left, int top, int right, int bottom)
        {
            if ((m_isRecInProgress == false) && IsAreaValid(left, top, right, bottom))
            {
                if (recordingBorder == null)
                {
                    recordingBorder = new SERecordingBorder();
                    recordingBorder.Show();
                    recordingBorder.setSize(left - Error_NoLinkedYouTubeAccount, top - Error_NoLinkedYouTubeAccount, right + Error_NoLinkedYouTubeAccount, bottom + Error_NoLinkedYouTubeAccount);
                }
                else if (recordingBorder != null)
                {
                    if (recordingBorder.Visible == false)
                    {
                        recordingBorder.setSize(left - Error_NoLinkedYouTubeAccount, top - Error_NoLinkedYouTubeAccount, right + Error_NoLinkedYouTubeAccount, bottom + Error_NoLinkedYouTubeAccount);
                        recordingBorder.Show();
                    }

                }
            }
        }

        /// <summary>
        /// Turns the folder into a full path and hands it to DevLog. Recorders launched afterwards
        /// receive it as their log folder. A null or empty argument changes nothing.
        /// </summary>
        [ComVisible(true)]
        public void EnableLogging(string strLogFileDir)
        {
            if(!String.IsNullOrEmpty(strLogFileDir))
            {
                m_LogFileDir = strLogFileDir;
                m_LogFileDir = new DirectoryInfo(m_LogFileDir).FullName;
                DevLog.SetLogFolder(m_LogFileDir);
            }
           
        }

        #endregion Recording

        #region Private Methods

        /// <summary>
        /// Looks for the requested simple name plus ".dll" beside this assembly. Dependencies
        /// placed there then load wherever the host process started, and returning null lets the
        /// normal load failure continue.
        /// </summary>
        private Assembly SERecordAndPublishResolveEventHandler(object sender, ResolveEventArgs args)
        {
            string strAssemblyName = new AssemblyName(args.Name).Name;
            string strAssemblyPath = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), strAssemblyName + ".dll");

            if (!File.Exists(strAssemblyPath))
            {
                return null;
            }

            return Assembly.LoadFrom(strAssemblyPath);
        }

        private void InitObject()
        {
        }
        #endregion Private Methods

        #region Helpers

        //
        // Redirect to google login on browser
        //
        public void RedirectTobrowser(string strReturnString)
        {
            // Returns at once: the sign-in runs as an async void method whose result arrives only
            // through the token fields and the broadcast window message.
            RequestAuthorizationCode(strReturnString);
        }

        /// <summary>
        /// Browser sign-in with PKCE: a random state and verifier, and an S256 challenge derived
        /// from the verifier. The method listens on a free loopback port, opens the consent page,
        /// and answers the single redirect with a page showing strReturnString that reloads after
        /// 15 seconds. It then checks the redirect for an error, a code and the expected state
        /// before exchanging the code.
        /// </summary>
        private async void RequestAuthorizationCode(string strReturnString)
        {
            string state = randomDataBase64url(32);
            string code_verifier = randomDataBase64url(32);
            string code_challenge = base64urlencodeNoPadding(sha256(code_verifier));
            string code_challenge_method = "S256";

            // Creates a redirect URI using an available port on the loopback address.
            string redirectURI = string.Format("http://{0}:{1}/", IPAddress.Loopback, GetRandomUnusedPort());

            // Creates an HttpListener to listen for requests on that redirect URI.
            var http = new System.Net.HttpListener();
            http.Prefixes.Add(redirectURI);
            http.Start();

            // Creates the OAuth 2.0 authorization request.
            string authorizationRequest = string.Format("{0}?response_type=code&scope={1}&redirect_uri={2}&client_id={3}&state={4}&code_challenge={5}&code_challenge_method={6}",
                authorizationEndpoint,
                "https://www.googleapis.com/auth/youtube.force-ssl",
                System.Uri.EscapeDataString(redirectURI),
                m_strClientID,
                state,
                code_challenge,
                code_challenge_method);

            // Opens request in the browser.
            try
            {
                // Starting a URL opens it in the default browser. Browser errors are shown in a
                // message box, but the listener still waits for a redirect.
                System.Diagnostics.Process.Start(authorizationRequest);
            }
            catch (System.ComponentModel.Win32Exception noBrowser)
            {
                if (noBrowser.ErrorCode == -2147467259)
                    MessageBox.Show(noBrowser.Message);
            }
            catch (Exception other)
            {
                MessageBox.Show(other.Message);
            }

            // Waits for the OAuth authorization response.
            var context = await http.GetContextAsync();

            // Sends an HTTP response to the browser.
            var response = context.Response;
            string responseString = string.Format("<html><head><meta http-equiv='refresh' content='15;url=https://google.com'></head><body>{0}</body></html>", strReturnString);
            var buffer = System.Text.Encoding.UTF8.GetBytes(responseString);
            response.ContentLength64 = buffer.Length;
            var responseOutput = response.OutputStream;
            // The listener is stopped only after the page has been written, so the browser gets
            // its reply even when the checks below return early.
            Task responseTask = responseOutput.WriteAsync(buffer, 0, buffer.Length).ContinueWith((task) =>
            {
                responseOutput.Close();
                http.Stop();
            });

            // Checks for errors.
            if (context.Request.QueryString.Get("error") != null)
            {
                return;
            }
            if (context.Request.QueryString.Get("code") == null
                || context.Request.QueryString.Get("state") == null)
            {
                return;
            }

            // extracts the code
            var code = context.Request.QueryString.Get("code");
            var incoming_state = context.Request.QueryString.Get("state");

            // Compares the receieved state to the expected value, to ensure that
            // this app made the request which resulted in authorization.
            if (incoming_state != state)
            {
                return;
            }

            performCodeExchange(code, code_verifier, redirectURI);
        }

        /// <summary>
        /// Posts the code, the same redirect address, the client ID, the verifier and the secret to
        /// the token endpoint as a form. The JSON reply's access and refresh tokens go into the
        /// fields, then host windows are notified. m_ClientSecrets must already exist. A protocol
        /// error's body is read and discarded, so the fields keep their old values.
        /// </summary>
        private async void performCodeExchange(string code, string code_verifier, string redirectURI)
        {
            // builds the  request
            string tokenRequestURI = tokenEndpoint;
            string tokenRequestBody = string.Format("code={0}&redirect_uri={1}&client_id={2}&code_verifier={3}&client_secret={4}&scope={5}&grant_type=authorization_code",
                code,
                System.Uri.EscapeDataString(redirectURI),
                m_strClientID,
                code_verifier,
                m_ClientSecrets.ClientSecret,
                "https://www.googleapis.com/auth/youtube.force-ssl"

                );

            // sends the request
            HttpWebRequest tokenRequest = (HttpWebRequest)WebRequest.Create(tokenRequestURI);
            tokenRequest.Method = "POST";
            tokenRequest.ContentType = "application/x-www-form-urlencoded";
            tokenRequest.Accept = "Accept=text/html,application/xhtml+xml,application/xml;q=0.9,*/*;q=0.8";
            byte[] _byteVersion = System.Text.Encoding.ASCII.GetBytes(tokenRequestBody);
            tokenRequest.ContentLength = _byteVersion.Length;
            Stream stream = tokenRequest.GetRequestStream();
            await stream.WriteAsync(_byteVersion, 0, _byteVersion.Length);
            stream.Close();

            try
            {
                // gets the response
                WebResponse tokenResponse = await tokenRequest.GetResponseAsync();
                using (StreamReader reader = new StreamReader(tokenResponse.GetResponseStream()))
                {
                    // reads response body
                    string responseText = await reader.ReadToEndAsync();

                    // converts to dictionary
                    Dictionary<string, string> tokenEndpointDecoded = JsonConvert.DeserializeObject<Dictionary<string, string>>(responseText);
                    // Only the fields change here. ValidateAccessToken picks the tokens up the
                    // next time GetUserCredentials has to rebuild the credential.
                    m_accToken = tokenEndpointDecoded["access_token"];

                    m_refToken = tokenEndpointDecoded["refresh_token"];
                    try
                    {
                        JSendMessageToCommunitWindows(RegisterWindowMessage("SE Communit Login Updated"));
                    }
                    catch (Exception e) when (e is DllNotFoundException || e is EntryPointNotFoundException)
                    {
                        // No host windows to tell outside Windows.
                    }
                }
            }
            catch (WebException ex)
            {
                if (ex.Status == WebExceptionStatus.ProtocolError)
                {
                    var response = ex.Response as HttpWebResponse;
                    if (response != null)
                    {
                        string responseText;
                        using (var reader = new StreamReader(response.GetResponseStream()))
                        {
                            responseText = await reader.ReadToEndAsync();
                        }
                    }
                }
            }
        }

        /// <summary>
        ///   Returns a random, unused port.
        /// </summary>
        public static int GetRandomUnusedPort()
        {
            // Port 0 lets the system pick a free loopback port. The listener is stopped before
            // returning, so the port is free again for the HttpListener to claim.
            var listener = new TcpListener(IPAddress.Loopback, 0);
            listener.Start();
            var port = ((IPEndPoint)listener.LocalEndpoint).Port;
            listener.Stop();
            return port;
        }

        #region Standalone client testing

        #region OAuth
        /// <summary>
        /// Returns URI-safe data with a given input length.
        /// </summary>
        /// <param name="length">Input length (nb. output will be longer)</param>
        public static string randomDataBase64url(uint length)
        {
            // 32 random bytes encode to 44 base64 characters with one '=' of padding, leaving 43
            // after stripping. That meets the minimum verifier length of the PKCE standard.
            RNGCryptoServiceProvider rng = new RNGCryptoServiceProvider();
            byte[] bytes = new byte[length];
            rng.GetBytes(bytes);
            return base64urlencodeNoPadding(bytes);
        }

        /// <summary>
        /// Returns the SHA256 hash of the input string.
        /// </summary>
        public static byte[] sha256(string inputStirng)
        {
            // ASCII is enough because the verifier holds only base64url characters. The 32-byte
            // digest then encodes to a 43-character challenge.
            byte[] bytes = System.Text.Encoding.ASCII.GetBytes(inputStirng);
            SHA256Managed sha256 = new SHA256Managed();
            return sha256.ComputeHash(bytes);
        }

        /// <summary>
        /// Base64url no-padding encodes the given input buffer.
        /// </summary>
        public static string base64urlencodeNoPadding(byte[] buffer)
        {
            // Maps '+' to '-' and '/' to '_' and drops the padding, so "a+b/cw==" becomes "a-b_cw"
            // and the result can go into a URL unescaped.
            string aBase64 = Convert.ToBase64String(buffer);

            // Convert Base64 to Base64url.
            var aBase64url = aBase64.Replace("+", "-").Replace("/", "_");
            aBase64url = aBase64url.Replace("=", ""); // Strip padding.

            return aBase64url;
        }
        #endregion OAuth

        #endregion Standalone client testing

        #endregion Helpers
    }
}
