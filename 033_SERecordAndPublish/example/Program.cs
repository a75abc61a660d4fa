// The example of README: ./start.sh recordpublish [workFolder] [title]
// Calls SERecordAndPublishClass through its COM interfaces as the host does: records a screen
// region for a second, signs in, uploads the recording with a title and tags, searches for the
// title and prints what it finds. The sign-in endpoints (stubs/TokenEndpoint) run in this process
// at the address the .config gives; the video service is the stand-in of stubs/YouTubeApi.
using System;
using System.Configuration;
using System.IO;
using System.Net;
using System.Text.RegularExpressions;
using System.Threading;
using SERecordAndPublish;
using TokenEndpoint;

namespace RecordPublishExample
{
    internal static class Program
    {
        [STAThread]
        private static int Main(string[] args)
        {
            string work = Path.GetFullPath(args.Length > 0 ? args[0] : Path.Combine(Path.GetTempPath(), "recordpublish"));
            string title = args.Length > 1 ? args[1] : "Bracket assembly walkthrough " + DateTime.Now.ToString("yyyyMMdd-HHmmss");
            Directory.CreateDirectory(work);
            if (string.IsNullOrEmpty(Environment.GetEnvironmentVariable("YOUTUBE_STANDIN_DIR")))
            {
                Environment.SetEnvironmentVariable("YOUTUBE_STANDIN_DIR", Path.Combine(work, "youtube"));
            }

            using (TokenEndpointServer signIn = new TokenEndpointServer(ConfiguredBaseUrl(), Path.Combine(work, "signin")))
            {
                signIn.Start();
                SERecordAndPublishClass component = new SERecordAndPublishClass();
                ISERecord recorder = component;
                ISEPublishAndSearchVideos publisher = component;
                recorder.InitSECOMComponent(Path.Combine(work, "config"));
                recorder.EnableLogging(Path.Combine(work, "log"));

                // Record a region for a second.
                object[] codecs = null;
                object codec = "";
                recorder.GetVideoCodecs(ref codecs, ref codec);
                string file = Path.Combine(work, "recording." + ((string)codec).ToLowerInvariant());
                if (File.Exists(file))
                {
                    File.Delete(file);
                }
                Console.WriteLine("recording 320x240 at (0,0) with codec {0} into {1}", codec, file);
                recorder.StartRecordingRegion(file, 0, 0, 320, 240, 320, 240, (string)codec, "");
                for (DateTime end = DateTime.Now.AddSeconds(1); DateTime.Now < end; Thread.Sleep(20))
                {
                    System.Windows.Forms.Application.DoEvents(); // the host's message loop: shows the recording border
                }
                recorder.StopRecording();
                object[] size = null;
                recorder.GetFileSize(file, ref size);
                Console.WriteLine("file size: {0} bytes", size != null ? size[0] : "(no file)");

                // Sign in: open the sign-in page as a browser would, and hand its code over.
                bool loggedIn = false;
                object userName = "", fullName = "";
                publisher.IsLoggedIn(ref loggedIn, ref userName, ref fullName);
                if (!loggedIn)
                {
                    object authUrl = "";
                    publisher.GetAuthURL(true, ref authUrl);
                    string page = new WebClient().DownloadString((string)authUrl);
                    string code = Regex.Match(page, "Success code=([^<]+)<").Groups[1].Value;
                    publisher.SetAccessCode(code);
                    publisher.IsLoggedIn(ref loggedIn, ref userName, ref fullName);
                }
                Console.WriteLine("signed in: {0} ({1})", loggedIn, userName);

                // Upload with a title and tags, and wait for it.
                object[] tags = { "bracket", "walkthrough" };
                publisher.Upload(file, ref tags, "Recorded with the example of README", "", "public", title, "");
                object progress = 0L, url = "";
                bool complete = false, failed = false;
                for (int i = 0; i < 300 && !complete; i++)
                {
                    Thread.Sleep(100);
                    publisher.GetProgress(ref progress, ref complete, ref url, ref failed);
                }
                Console.WriteLine("upload: complete={0} failed={1} url={2}", complete, failed, url);

                // Search for the title.
                object[] videos = null;
                bool hasMore = false;
                publisher.SearchVideos(title, ref videos, ref hasMore, "", false, false, false, false, false, false, false);
                Console.WriteLine("search \"{0}\": {1} video(s)", title, videos != null ? videos.Length : 0);
                foreach (object[] v in videos ?? new object[0])
                {
                    Console.WriteLine("  id={1} title=\"{2}\" views={3} author={4} likes={5} dislikes={6} url={7}", v);
                }
                return (complete && !failed && videos != null && videos.Length > 0) ? 0 : 1;
            }
        }

        // http://host:port/ of the TokenEndpoint setting in this program's .config.
        private static string ConfiguredBaseUrl()
        {
            ClientSettingsSection section = (ClientSettingsSection)ConfigurationManager.GetSection("applicationSettings/SERecordAndPublish.Properties.Settings");
            Uri token = new Uri(section.Settings.Get("TokenEndpoint").Value.ValueXml.InnerText);
            return token.GetLeftPart(UriPartial.Authority) + "/";
        }
    }
}
