// Part of the YouTube Data API stand-in (see YouTubeService.cs): the local folder that holds what
// was uploaded, commented, rated and reported. Folder: environment variable YOUTUBE_STANDIN_DIR,
// else <LocalApplicationData>/YouTubeStandIn.
//   videos/<id>.json  the video's metadata      videos/<id>.video  the uploaded bytes
//   comments/<id>.json  comments of a video     ratings/<id>.json  rating of each user
//   reports/<id>.json  abuse reports            playlists/<id>.txt  video ids, one a line
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using Newtonsoft.Json;

namespace Google.Apis.YouTube.v3
{
    internal class StoredVideo
    {
        public string Id;
        public string Title;
        public string Description;
        public List<string> Tags = new List<string>();
        public string CategoryId;
        public string PrivacyStatus;
        public string ChannelTitle;
        public DateTime PublishedAt;
        public long Size;
    }

    internal class StoredComment
    {
        public string Id;
        public string Text;
        public string Author;
        public DateTime UpdatedAt;
    }

    internal class StoredReport
    {
        public string ReasonId;
        public string Reporter;
        public DateTime At;
    }

    internal static class LocalStore
    {
        private static readonly object s_lock = new object();

        internal static string Root
        {
            get
            {
                string dir = Environment.GetEnvironmentVariable("YOUTUBE_STANDIN_DIR");
                if (string.IsNullOrEmpty(dir))
                {
                    dir = Path.Combine(Environment.GetFolderPath(Environment.SpecialFolder.LocalApplicationData), "YouTubeStandIn");
                }
                return dir;
            }
        }

        private static string FilePath(string folder, string name)
        {
            string dir = Path.Combine(Root, folder);
            Directory.CreateDirectory(dir);
            return Path.Combine(dir, name);
        }

        private static T Read<T>(string path) where T : class
        {
            lock (s_lock)
            {
                return File.Exists(path) ? JsonConvert.DeserializeObject<T>(File.ReadAllText(path)) : null;
            }
        }

        private static void Write(string path, object value)
        {
            lock (s_lock)
            {
                File.WriteAllText(path, JsonConvert.SerializeObject(value, Formatting.Indented));
            }
        }

        internal static string NewId()
        {
            // Like a YouTube video id, the result has 11 characters from the URL-safe base64
            // alphabet, but here it is cut from a random Guid instead of being assigned by the
            // service.
            return Convert.ToBase64String(Guid.NewGuid().ToByteArray()).Substring(0, 11).Replace('+', '-').Replace('/', '_');
        }

        internal static string VideoFile(string id)
        {
            return FilePath("videos", id + ".video");
        }

        internal static void SaveVideo(StoredVideo video)
        {
            Write(FilePath("videos", video.Id + ".json"), video);
        }

        internal static StoredVideo LoadVideo(string id)
        {
            if (string.IsNullOrEmpty(id) || id.IndexOfAny(Path.GetInvalidFileNameChars()) >= 0)
            {
                return null;
            }
            return Read<StoredVideo>(FilePath("videos", id + ".json"));
        }

        internal static List<StoredVideo> AllVideos()
        {
            string dir = Path.Combine(Root, "videos");
            if (!Directory.Exists(dir))
            {
                return new List<StoredVideo>();
            }
            return Directory.GetFiles(dir, "*.json").Select(f => Read<StoredVideo>(f)).Where(v => v != null).ToList();
        }

        internal static List<StoredComment> LoadComments(string videoId)
        {
            return Read<List<StoredComment>>(FilePath("comments", videoId + ".json")) ?? new List<StoredComment>();
        }

        internal static void AddComment(string videoId, StoredComment comment)
        {
            lock (s_lock)
            {
                List<StoredComment> comments = LoadComments(videoId);
                comments.Add(comment);
                Write(FilePath("comments", videoId + ".json"), comments);
            }
        }

        internal static Dictionary<string, string> LoadRatings(string videoId)
        {
            return Read<Dictionary<string, string>>(FilePath("ratings", videoId + ".json")) ?? new Dictionary<string, string>();
        }

        internal static void SetRating(string videoId, string user, string rating)
        {
            lock (s_lock)
            {
                Dictionary<string, string> ratings = LoadRatings(videoId);
                if (rating == "none")
                {
                    ratings.Remove(user);
                }
                else
                {
                    ratings[user] = rating;
                }
                Write(FilePath("ratings", videoId + ".json"), ratings);
            }
        }

        internal static void AddReport(string videoId, StoredReport report)
        {
            lock (s_lock)
            {
                List<StoredReport> reports = Read<List<StoredReport>>(FilePath("reports", videoId + ".json")) ?? new List<StoredReport>();
                reports.Add(report);
                Write(FilePath("reports", videoId + ".json"), reports);
            }
        }

        internal static List<string> LoadPlaylist(string playlistId)
        {
            string path = FilePath("playlists", playlistId + ".txt");
            if (!File.Exists(path))
            {
                return new List<string>();
            }
            return File.ReadAllLines(path).Select(l => l.Trim()).Where(l => l.Length > 0).ToList();
        }
    }
}
