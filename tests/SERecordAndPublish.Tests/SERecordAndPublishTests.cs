/*
 * Tests the recording and publishing component through its two interfaces, ISERecord and
 * ISEPublishAndSearchVideos. SignInFixture starts a local token endpoint server once for the class
 * and points the sign-in settings at it. Each test gets its own temp folder, and the constructor
 * points the video store's environment variable there, so uploads, reports and unreadable videos
 * stay inside that folder. Components come from NewComponent, which records them so that Dispose
 * can log each one out. SignIn follows the host's code flow, and Upload polls GetProgress until
 * the upload ends.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Reflection;
using System.Text.RegularExpressions;
using System.Threading;
using SERecordAndPublish;
using TokenEndpoint;
using Xunit;

namespace SERecordAndPublish.Tests
{
    /// <summary>The stand-in sign-in endpoints on this machine, and the settings pointed at them.</summary>
    public sealed class SignInFixture : IDisposable
    {
        /// <summary>
        /// Through IClassFixture this runs once for all tests of the class: the server starts
        /// first, then the settings are pointed at it.
        /// </summary>
        public SignInFixture()
        {
            Server = new TokenEndpointServer(BaseUrl, null);
            Server.Start();
            PointSettingsHere();
        }

        /// <summary>
        /// The server and all three endpoint settings are built from this one base, so changing it
        /// moves both together.
        /// </summary>
        private const string BaseUrl = "http://127.0.0.1:47682/";

        /// <summary>Sets the sign-in addresses to the stand-in (again after a Reload of the settings).</summary>
        public static void PointSettingsHere()
        {
            // Indexer writes change only the in-memory settings; a Reload drops them, which is why
            // the refresh-token test calls this method again.
            Properties.Settings.Default["AuthorizationUrl"] = BaseUrl + "o/oauth2/auth";
            Properties.Settings.Default["AuthorizationEndpoint"] = BaseUrl + "o/oauth2/v2/auth";
            Properties.Settings.Default["TokenEndpoint"] = BaseUrl + "oauth2/v4/token";
            // A user with no saved settings yet gets the first run's Upgrade, which would load them again.
            Properties.Settings.Default["UpgradeRequired"] = false;
        }

        public TokenEndpointServer Server { get; private set; }

        public void Dispose()
        {
            // Runs after the last test of the class.
            Server.Dispose();
        }
    }

    public class SERecordAndPublishTests : IClassFixture<SignInFixture>, IDisposable
    {
        private readonly string m_dir;
        /// <summary>
        /// Every component made is kept here, so Dispose can log out each one even when a test
        /// fails.
        /// </summary>
        private readonly List<SERecordAndPublishClass> m_components = new List<SERecordAndPublishClass>();

        public SERecordAndPublishTests(SignInFixture signIn)
        {
            m_dir = Path.Combine(Path.GetTempPath(), "SERecordAndPublish.Tests", Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(m_dir);
            // The variable applies to the whole process; tests of one class run one at a time, so
            // each test sets it to its own folder.
            Environment.SetEnvironmentVariable("YOUTUBE_STANDIN_DIR", Path.Combine(m_dir, "youtube"));
        }

        public void Dispose()
        {
            foreach (SERecordAndPublishClass component in m_components)
            {
                ((ISEPublishAndSearchVideos)component).Logout();
            }
            // Logout runs for every component before the folder is deleted.
            Directory.Delete(m_dir, true);
        }

        // A component as the host makes it. Its finalizer would store its refresh token at some
        // later time into the shared settings, so the tests that want that run it themselves.
        private SERecordAndPublishClass NewComponent()
        {
            SERecordAndPublishClass component = new SERecordAndPublishClass();
            GC.SuppressFinalize(component);
            // Added before InitSECOMComponent, so Dispose also covers a component whose
            // initialization throws.
            m_components.Add(component);
            ((ISERecord)component).InitSECOMComponent(Path.Combine(m_dir, "config"));
            return component;
        }

        // Signs in as the host does with a code: the sign-in page gives the code, SetAccessCode takes it.
        private static void SignIn(ISEPublishAndSearchVideos publisher)
        {
            // Starts as a string because GetAuthURL takes it by ref as object.
            object authUrl = "";
            publisher.GetAuthURL(true, ref authUrl);
            string page = new WebClient().DownloadString((string)authUrl);
            // The code is the text after "Success code=" up to the next '<'; if the page lacks
            // this, the code is empty and the next assert fails.
            string code = Regex.Match(page, "Success code=([^<]+)<").Groups[1].Value;
            // Zero means success here and in the other calls; the failure tests expect 1.
            Assert.Equal(0, publisher.SetAccessCode(code));
        }

        private static bool IsLoggedIn(ISEPublishAndSearchVideos publisher)
        {
            bool loggedIn = false;
            object userName = "", fullName = "";
            // Only the flag is used; both names are discarded.
            publisher.IsLoggedIn(ref loggedIn, ref userName, ref fullName);
            return loggedIn;
        }

        private string Upload(ISEPublishAndSearchVideos publisher, string title, params object[] tags)
        {
            string file = Path.Combine(m_dir, title + ".png");
            // Writes 3000 bytes, 0 to 255 repeated (the byte cast wraps), so the file has content
            // but nothing the tests read back.
            File.WriteAllBytes(file, Enumerable.Range(0, 3000).Select(i => (byte)i).ToArray());
            Assert.Equal(0, publisher.Upload(file, ref tags, "description of " + title, "", "public", title, ""));
            object progress = 0L, url = "";
            bool complete = false, failed = false;
            // Polls up to 100 times, 50 ms apart (about 5 seconds), stopping once complete; the
            // upload must finish and not fail.
            for (int i = 0; i < 100 && !complete; i++)
            {
                Thread.Sleep(50);
                publisher.GetProgress(ref progress, ref complete, ref url, ref failed);
            }
            Assert.True(complete);
            Assert.False(failed);
            // The video id is the text after "v=" in the returned URL; a URL ending in "?v=abc"
            // gives "abc".
            return ((string)url).Substring(((string)url).IndexOf("v=") + 2);
        }

        private static object[][] Search(ISEPublishAndSearchVideos publisher, string key)
        {
            object[] videos = null;
            bool hasMore = false;
            publisher.SearchVideos(key, ref videos, ref hasMore, "", false, false, false, false, false, false, false);
            // Each result is itself an object[]; the tests read the id at 1, the title at 2, the
            // uploader at 4 and the like count at 5.
            return videos.Cast<object[]>().ToArray();
        }

        [Fact]
        public void RecordRegion_PauseResumeStop_SendsTheMessagesInOrder_AndWritesTheFile()
        {
            ISERecord recorder = NewComponent();
            string log = Path.Combine(m_dir, "log");
            recorder.EnableLogging(log);
            string file = Path.Combine(m_dir, "region.png");

            // The region numbers and codec are expected, in order, in the STR message of the log,
            // and the written frame is expected to be 32 by 24.
            recorder.StartRecordingRegion(file, 0, 0, 64, 48, 32, 24, "PNG", "");
            recorder.Pause();
            recorder.Resume();
            recorder.StopRecording();

            // The recorder logs "exit" after StopRecording has returned.
            string logFile = Path.Combine(log, "SERecordWrapper.log");
            // Waits up to 100 × 50 ms for the log to end with " exit"; the log file must already
            // exist, or ReadAllText throws.
            for (int i = 0; i < 100 && !File.ReadAllText(logFile).TrimEnd().EndsWith(" exit"); i++)
            {
                Thread.Sleep(50);
            }
            // Cuts each line after its first space and drops the "started" and "replied" lines,
            // leaving the messages in the order they were sent.
            string[] messages = File.ReadAllLines(logFile)
                .Select(l => l.Substring(l.IndexOf(' ') + 1))
                .Where(l => !l.StartsWith("started") && !l.StartsWith("replied"))
                .ToArray();
            Assert.Equal(new[] { "STR|" + file + "|0|0|64|48|32|24|PNG|", "PAUSE|", "RESUME|", "STOP|", "exit" }, messages);
            object[] size = null;
            recorder.GetFileSize(file, ref size);
            // GetFileSize returns the size as a string in the first element.
            Assert.Equal(new FileInfo(file).Length.ToString(), size[0]);
            using (System.Drawing.Image frame = System.Drawing.Image.FromFile(file))
            {
                Assert.Equal(new System.Drawing.Size(32, 24), frame.Size);
            }
        }

        [Fact]
        public void Upload_ThenSearchVideos_FindsTheVideoByItsTags()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);
            string id = Upload(publisher, "Gusset plate", "gusset", "sheet metal");
            // The second upload has other tags, so the "sheet metal" search must find only the
            // first.
            Upload(publisher, "Shaft key", "keyway");

            object[][] byTag = Search(publisher, "sheet metal");
            object[][] bySolidEdgeTag = Search(publisher, "SE2021");

            Assert.Single(byTag);
            Assert.Equal(id, byTag[0][1]);
            Assert.Equal("Gusset plate", byTag[0][2]);
            Assert.Equal(Environment.UserName, byTag[0][4]);
            // Neither upload was given "SE2021", yet both are expected, so the tag is added to
            // every upload.
            Assert.Equal(2, bySolidEdgeTag.Length);
        }

        [Fact]
        public void GetVideoCodecs_ListsTheRecordersCodecs_AndTheCurrentOne()
        {
            ISERecord recorder = NewComponent();
            object[] codecs = null;
            object current = null;

            recorder.GetVideoCodecs(ref codecs, ref current);
            // CleanUp runs before the asserts; the values were already returned through the refs.
            recorder.CleanUp();

            Assert.Equal(new object[] { "PNG" }, codecs);
            Assert.Equal("PNG", current);
        }

        [Fact]
        public void SearchVideos_PagesByTwenty_WithGetNextAndGetPrev()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);
            // 21 uploads are one more than a page of 20, so GetNext gives a single video and no
            // more pages, and GetPrev returns 1 and the first page again.
            for (int i = 0; i < 21; i++)
            {
                Upload(publisher, "Flange " + i, "flange");
            }
            object[] page = null;
            bool hasMore = false;

            publisher.SearchVideos("flange", ref page, ref hasMore, "", false, false, false, false, false, false, false);
            Assert.Equal(20, page.Length);
            Assert.True(hasMore);
            publisher.GetNext(ref page, ref hasMore);
            Assert.Single(page);
            Assert.False(hasMore);
            Assert.Equal(1, publisher.GetPrev(ref page));
            Assert.Equal(20, page.Length);
        }

        [Fact]
        public void SearchVideos_WhoseRequestFails_ReturnsAnError()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            // A video the service cannot read makes its search fail, as a service error would.
            Directory.CreateDirectory(Path.Combine(m_dir, "youtube", "videos"));
            // "{" is incomplete JSON, so reading this video fails during the search.
            File.WriteAllText(Path.Combine(m_dir, "youtube", "videos", "broken.json"), "{");
            object[] videos = null;
            bool hasMore = false;
            int result;
            // OK on the message that shows the error.
            using (var timer = new System.Windows.Forms.Timer { Interval = 100 })
            {
                // A Windows Forms timer ticks only while messages are pumped; the modal error box
                // pumps them, and the tick closes it so that SearchVideos can return.
                timer.Tick += (s, e) => { foreach (System.Windows.Forms.Form box in System.Windows.Forms.Application.OpenForms.Cast<System.Windows.Forms.Form>().ToArray()) box.Close(); };
                timer.Start();
                result = publisher.SearchVideos("gusset", ref videos, ref hasMore, "", false, false, false, false, false, false, false);
            }

            // The error gives 1, and videos stays null instead of becoming an empty array.
            Assert.Equal(1, result);
            Assert.Null(videos);
        }

        [Fact]
        public void AddLike_IsCountedInTheSearchResult_AndFlagAsInappropriate_FilesAReport()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);
            string id = Upload(publisher, "Clevis pin", "clevis");

            Assert.Equal(0, publisher.AddLike(id));
            Assert.Equal(0, publisher.FlagAsInappropriate(id));

            // The like count comes back as the string "1" in column 5.
            Assert.Equal("1", Search(publisher, "clevis")[0][5]);
            // The report is a JSON file named after the video id in the store's reports folder.
            Assert.True(File.Exists(Path.Combine(m_dir, "youtube", "reports", id + ".json")));
        }

        [Fact]
        public void Logout_SignsOut()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);
            Assert.True(IsLoggedIn(publisher));

            publisher.Logout();

            Assert.False(IsLoggedIn(publisher));
        }

        [Fact]
        public void Upload_WithoutSignIn_IsRefused()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            object[] tags = { "gusset" };

            // The file does not exist and there is no sign-in; the call returns 1, and the search
            // below finds nothing, so nothing was stored.
            Assert.Equal(1, publisher.Upload(Path.Combine(m_dir, "none.png"), ref tags, "", "", "public", "Gusset", ""));
            Assert.Empty(Search(publisher, "Gusset"));
        }

        [Fact]
        public void PostComment_ThenGetComments_ReturnsIt()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);
            string id = Upload(publisher, "Hinge", "hinge");

            Assert.Equal(0, publisher.PostComment(id, "Nice fillets"));
            object[] comments = null;
            int last = publisher.GetComments(id, true, ref comments);

            Assert.Equal(1, last);
            object[] comment = Assert.IsType<object[]>(Assert.Single(comments));
            Assert.Equal("Nice fillets", comment[0]);
            Assert.Equal(Environment.UserName, comment[1]);
            // The date is compared with today's date in the current culture's "MMM d, yyyy" form.
            Assert.Equal(string.Format("{0:MMM d, yyyy}", DateTime.Now), comment[2]);
        }

        [Fact]
        public void PostComment_OnAnUnknownVideo_Fails()
        {
            ISEPublishAndSearchVideos publisher = NewComponent();
            SignIn(publisher);

            // An id with no stored video makes the comment fail with 1.
            Assert.Equal(1, publisher.PostComment("nosuchvideo", "Nice fillets"));
        }

        [Theory]
        [InlineData(true)]
        [InlineData(false)]
        public void RefreshToken_IsStoredEncryptedInSettings_AndSignsInTheNextComponent_WhenKeepMeSignedIn(bool keepMeSignedIn)
        {
            SERecordAndPublishClass first = NewComponent();
            SignIn(first);
            first.SetKeepMeSignedIn(keepMeSignedIn);

            // What the component does when the host releases it.
            typeof(SERecordAndPublishClass).GetMethod("Finalize", BindingFlags.Instance | BindingFlags.NonPublic).Invoke(first, null);
            // Reload reads the saved settings back, which shows the token was persisted; it also
            // drops the endpoint overrides, so they are set again.
            Properties.Settings.Default.Reload();
            SignInFixture.PointSettingsHere();
            string stored;
            // The setting holds the encrypted bytes as Base64; the decrypted text ends with the
            // delimiter and the Windows account name.
            CryptoService.DecryptData(Convert.FromBase64String(Properties.Settings.Default.RefreshToken), out stored);
            SERecordAndPublishClass next = NewComponent();

            Assert.EndsWith(first.m_strTokenDelimiter + System.Security.Principal.WindowsIdentity.GetCurrent().Name, stored);
            Assert.Equal(keepMeSignedIn, stored.StartsWith("refresh-"));
            Assert.Equal(keepMeSignedIn, Properties.Settings.Default.KeepMeSignedIn);
            // The new component is expected to be signed in from the stored token only when
            // keep-me-signed-in was set.
            Assert.Equal(keepMeSignedIn, IsLoggedIn(next));
        }
    }
}
