// Stand-in for the YouTube Data API v3 client library (Google.Apis.YouTube.v3), which is not served
// here; the video service itself is a sign-in service that is not rebuilt. It has the types and
// members SERecordAndPublish calls and answers them from a local folder (LocalStore.cs): uploads,
// comments, ratings and reports are kept there, and search, video lists and comment lists answer
// from what was uploaded. Calls that need a signed-in user want a UserCredential with an access
// token as HttpClientInitializer (the token itself is not checked); the user is the machine's user.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using System.Threading.Tasks;
using Google.Apis.Auth.OAuth2;
using Google.Apis.Services;
using Google.Apis.Upload;
using Google.Apis.YouTube.v3.Data;

namespace Google.Apis.YouTube.v3
{
    public class YouTubeService
    {
        public static class Scope
        {
            public const string YoutubeForceSsl = "https://www.googleapis.com/auth/youtube.force-ssl";
            public const string YoutubeUpload = "https://www.googleapis.com/auth/youtube.upload";
        }

        private readonly BaseClientService.Initializer m_initializer;

        public YouTubeService(BaseClientService.Initializer initializer)
        {
            m_initializer = initializer;
            Videos = new VideosResource(this);
            Search = new SearchResource(this);
            CommentThreads = new CommentThreadsResource(this);
            Channels = new ChannelsResource(this);
            PlaylistItems = new PlaylistItemsResource(this);
        }

        public VideosResource Videos { get; private set; }
        public SearchResource Search { get; private set; }
        public CommentThreadsResource CommentThreads { get; private set; }
        public ChannelsResource Channels { get; private set; }
        public PlaylistItemsResource PlaylistItems { get; private set; }

        /// <summary>The signed-in user, or null when the service was made with an API key only.</summary>
        internal string SignedInUser
        {
            get
            {
                UserCredential credential = m_initializer.HttpClientInitializer as UserCredential;
                if (credential == null || credential.Token == null || string.IsNullOrEmpty(credential.Token.AccessToken))
                {
                    return null;
                }
                return Environment.UserName;
            }
        }

        internal string RequireUser()
        {
            string user = SignedInUser;
            if (user == null)
            {
                throw new GoogleApiException("youtube", "Login Required");
            }
            return user;
        }

        /// <summary>
        /// ViewCount is always 0 here, while the real API reports a video's views; LikeCount counts
        /// the users whose stored rating is like, so two users who liked give 2.
        /// </summary>
        internal static Video ToVideo(StoredVideo stored)
        {
            Dictionary<string, string> ratings = LocalStore.LoadRatings(stored.Id);
            return new Video
            {
                Id = stored.Id,
                Snippet = new VideoSnippet
                {
                    Title = stored.Title,
                    Description = stored.Description,
                    Tags = stored.Tags,
                    CategoryId = stored.CategoryId,
                    ChannelTitle = stored.ChannelTitle,
                    PublishedAt = stored.PublishedAt,
                    Thumbnails = Thumbnails(stored.Id)
                },
                Status = new VideoStatus { PrivacyStatus = stored.PrivacyStatus },
                Statistics = new VideoStatistics
                {
                    ViewCount = 0,
                    LikeCount = (ulong)ratings.Values.Count(r => r == "like"),
                    DislikeCount = (ulong)ratings.Values.Count(r => r == "dislike")
                }
            };
        }

        /// <summary>
        /// The default thumbnail points at a file URI of the uploaded video bytes, not at an image
        /// as in the real API, so code that loads it as a picture gets the video file.
        /// </summary>
        internal static ThumbnailDetails Thumbnails(string videoId)
        {
            return new ThumbnailDetails { Default__ = new Thumbnail { Url = new Uri(LocalStore.VideoFile(videoId)).AbsoluteUri } };
        }

        /// <summary>
        /// Page tokens here are decimal offsets into the full result list, unlike the opaque
        /// strings of the real API; a missing, unparsable, zero or negative token means the first
        /// page. With 12 matches and 5 a page, token "5" gives items 5 to 9, next "10" and previous
        /// "0".
        /// </summary>
        internal static int Offset(string pageToken)
        {
            int offset;
            return (int.TryParse(pageToken, out offset) && offset > 0) ? offset : 0;
        }
    }

    public class UploadProgressInfo : IUploadProgress
    {
        public UploadStatus Status { get; internal set; }
        public long BytesSent { get; internal set; }
        public Exception Exception { get; internal set; }
    }

    public class VideosResource
    {
        private readonly YouTubeService m_service;

        internal VideosResource(YouTubeService service)
        {
            m_service = service;
        }

        /// <summary>
        /// part and contentType are ignored in this stub; the real call sends them, and the part
        /// list decides which body fields are written and returned.
        /// </summary>
        public InsertMediaUpload Insert(Video body, string part, Stream stream, string contentType)
        {
            return new InsertMediaUpload(m_service, body, stream);
        }

        public ListRequest List(string part)
        {
            return new ListRequest();
        }

        public RateRequest Rate(string id, RateRequest.RatingEnum rating)
        {
            return new RateRequest(m_service, id, rating);
        }

        public ReportAbuseRequest ReportAbuse(VideoAbuseReport body)
        {
            return new ReportAbuseRequest(m_service, body);
        }

        public class InsertMediaUpload
        {
            private readonly YouTubeService m_service;
            private readonly Video m_body;
            private readonly Stream m_stream;

            internal InsertMediaUpload(YouTubeService service, Video body, Stream stream)
            {
                m_service = service;
                m_body = body;
                m_stream = stream;
                ChunkSize = 10 * 1024 * 1024;
            }

            public int ChunkSize { get; set; }

            public event Action<IUploadProgress> ProgressChanged;
            public event Action<Video> ResponseReceived;

            /// <summary>Copies the stream chunk by chunk into the store; the video is listed once all of it is there.</summary>
            public Task<IUploadProgress> UploadAsync(CancellationToken cancellationToken)
            {
                return Task.Run(() => Upload(cancellationToken));
            }

            private IUploadProgress Upload(CancellationToken cancellationToken)
            {
                UploadProgressInfo progress = new UploadProgressInfo { Status = UploadStatus.Starting };
                string id = LocalStore.NewId();
                string file = LocalStore.VideoFile(id);
                try
                {
                    string user = m_service.RequireUser();
                    Report(progress);
                    progress.Status = UploadStatus.Uploading;
                    Report(progress);
                    byte[] buffer = new byte[Math.Max(1, ChunkSize)];
                    using (FileStream target = new FileStream(file, FileMode.Create))
                    {
                        int read;
                        while ((read = m_stream.Read(buffer, 0, buffer.Length)) > 0)
                        {
                            cancellationToken.ThrowIfCancellationRequested();
                            target.Write(buffer, 0, read);
                            progress.BytesSent += read;
                            Report(progress);
                        }
                    }
                    VideoSnippet snippet = m_body.Snippet ?? new VideoSnippet();
                    StoredVideo stored = new StoredVideo
                    {
                        Id = id,
                        Title = snippet.Title,
                        Description = snippet.Description,
                        Tags = snippet.Tags != null ? snippet.Tags.ToList() : new List<string>(),
                        CategoryId = snippet.CategoryId,
                        PrivacyStatus = (m_body.Status != null && m_body.Status.PrivacyStatus != null) ? m_body.Status.PrivacyStatus : "public",
                        ChannelTitle = user,
                        PublishedAt = DateTime.Now,
                        Size = progress.BytesSent
                    };
                    LocalStore.SaveVideo(stored);
                    progress.Status = UploadStatus.Completed;
                    Report(progress);
                    ResponseReceived?.Invoke(YouTubeService.ToVideo(stored));
                }
                catch (Exception ex)
                {
                    if (File.Exists(file))
                    {
                        File.Delete(file);
                    }
                    progress.Exception = ex;
                    progress.Status = UploadStatus.Failed;
                    Report(progress);
                }
                return progress;
            }

            private void Report(UploadProgressInfo progress)
            {
                ProgressChanged?.Invoke(new UploadProgressInfo { Status = progress.Status, BytesSent = progress.BytesSent, Exception = progress.Exception });
            }
        }

        public class ListRequest
        {
            public string Id { get; set; }

            /// <summary>
            /// Any stored video whose id is given is listed, private ones too and without sign-in,
            /// while the real API shows a private video only to its owner.
            /// </summary>
            public VideoListResponse Execute()
            {
                List<Video> items = new List<Video>();
                foreach (string id in (Id ?? "").Split(','))
                {
                    StoredVideo stored = LocalStore.LoadVideo(id.Trim());
                    if (stored != null)
                    {
                        items.Add(YouTubeService.ToVideo(stored));
                    }
                }
                return new VideoListResponse { Items = items };
            }
        }

        public class RateRequest
        {
            /// <summary>
            /// Only Like and Dislike exist in this stub; the real enum also has a value that clears
            /// a user's rating.
            /// </summary>
            public enum RatingEnum
            {
                Like,
                Dislike
            }

            private readonly YouTubeService m_service;
            private readonly string m_id;
            private readonly RatingEnum m_rating;

            internal RateRequest(YouTubeService service, string id, RatingEnum rating)
            {
                m_service = service;
                m_id = id;
                m_rating = rating;
            }

            public string Execute()
            {
                string user = m_service.RequireUser();
                if (LocalStore.LoadVideo(m_id) == null)
                {
                    throw new GoogleApiException("youtube", "Video not found: " + m_id);
                }
                LocalStore.SetRating(m_id, user, m_rating == RatingEnum.Like ? "like" : "dislike");
                return "";
            }
        }

        public class ReportAbuseRequest
        {
            private readonly YouTubeService m_service;
            private readonly VideoAbuseReport m_body;

            internal ReportAbuseRequest(YouTubeService service, VideoAbuseReport body)
            {
                m_service = service;
                m_body = body;
            }

            public string Execute()
            {
                string user = m_service.RequireUser();
                if (LocalStore.LoadVideo(m_body.VideoId) == null)
                {
                    throw new GoogleApiException("youtube", "Video not found: " + m_body.VideoId);
                }
                LocalStore.AddReport(m_body.VideoId, new StoredReport { ReasonId = m_body.ReasonId, Reporter = user, At = DateTime.Now });
                return "";
            }
        }
    }

    public class SearchResource
    {
        private readonly YouTubeService m_service;

        internal SearchResource(YouTubeService service)
        {
            m_service = service;
        }

        public ListRequest List(string part)
        {
            return new ListRequest();
        }

        public class ListRequest
        {
            public enum OrderEnum
            {
                Rating,
                /// <summary>Accepted; the stand-in counts no views, so the results keep their date order.</summary>
                ViewCount
            }

            public enum VideoDefinitionEnum
            {
                High
            }

            public enum SafeSearchEnum
            {
                Strict
            }

            /// <summary>
            /// Execute never reads Type, SafeSearch or ForDeveloper, so they filter nothing here,
            /// unlike the real search.
            /// </summary>
            public string Type { get; set; }
            public string Q { get; set; }
            public OrderEnum? Order { get; set; }
            /// <summary>Accepted; the stand-in keeps no video definition, so it does not filter on it.</summary>
            public VideoDefinitionEnum? VideoDefinition { get; set; }
            public SafeSearchEnum? SafeSearch { get; set; }
            public DateTime? PublishedAfter { get; set; }
            public long? MaxResults { get; set; }
            public bool? ForDeveloper { get; set; }
            public string PageToken { get; set; }

            /// <summary>
            /// Public videos whose title, description or tags hold every comma-separated term of Q,
            /// newest first (by likes with Order Rating), one page of MaxResults (default 5).
            /// </summary>
            public SearchListResponse Execute()
            {
                // The real search ranks by relevance by default and reads | and - in Q as or and
                // not; this stub keeps only videos that hold each comma-separated term as a
                // case-insensitive substring.
                string[] terms = (Q ?? "").Split(',').Select(t => t.Trim()).Where(t => t.Length > 0).ToArray();
                IEnumerable<StoredVideo> found = LocalStore.AllVideos()
                    .Where(v => v.PrivacyStatus == "public")
                    .Where(v => PublishedAfter == null || v.PublishedAt >= PublishedAfter.Value)
                    .Where(v => terms.All(t => Text(v).IndexOf(t, StringComparison.OrdinalIgnoreCase) >= 0))
                    .OrderByDescending(v => v.PublishedAt);
                if (Order == OrderEnum.Rating)
                {
                    found = found.OrderByDescending(v => LocalStore.LoadRatings(v.Id).Values.Count(r => r == "like"));
                }
                List<StoredVideo> all = found.ToList();
                // MaxResults is not capped here, while the real API rejects values above 50.
                int pageSize = (int)(MaxResults ?? 5);
                int offset = YouTubeService.Offset(PageToken);
                SearchListResponse response = new SearchListResponse { Items = new List<SearchResult>() };
                foreach (StoredVideo v in all.Skip(offset).Take(pageSize))
                {
                    response.Items.Add(new SearchResult
                    {
                        Id = new ResourceId { VideoId = v.Id },
                        Snippet = new SearchResultSnippet { Title = v.Title, ChannelTitle = v.ChannelTitle, Thumbnails = YouTubeService.Thumbnails(v.Id) }
                    });
                }
                if (offset + pageSize < all.Count)
                {
                    response.NextPageToken = (offset + pageSize).ToString();
                }
                if (offset > 0)
                {
                    response.PrevPageToken = Math.Max(0, offset - pageSize).ToString();
                }
                return response;
            }

            private static string Text(StoredVideo v)
            {
                return v.Title + "\n" + v.Description + "\n" + string.Join("\n", v.Tags);
            }
        }
    }

    public class CommentThreadsResource
    {
        private readonly YouTubeService m_service;

        internal CommentThreadsResource(YouTubeService service)
        {
            m_service = service;
        }

        public ListRequest List(string part)
        {
            return new ListRequest();
        }

        public InsertRequest Insert(CommentThread body, string part)
        {
            return new InsertRequest(m_service, body);
        }

        public class ListRequest
        {
            public string VideoId { get; set; }
            public string PageToken { get; set; }
            public long? MaxResults { get; set; }

            /// <summary>The video's comments, newest first, one page of MaxResults (default 20).</summary>
            public CommentThreadListResponse Execute()
            {
                // Replies are never filled and TextDisplay is the plain stored text, while the
                // real API can return replies and may give TextDisplay as HTML.
                List<StoredComment> all = LocalStore.LoadComments(VideoId).OrderByDescending(c => c.UpdatedAt).ToList();
                int pageSize = (int)(MaxResults ?? 20);
                int offset = YouTubeService.Offset(PageToken);
                CommentThreadListResponse response = new CommentThreadListResponse { Items = new List<CommentThread>() };
                foreach (StoredComment c in all.Skip(offset).Take(pageSize))
                {
                    response.Items.Add(new CommentThread
                    {
                        Id = c.Id,
                        Snippet = new CommentThreadSnippet
                        {
                            VideoId = VideoId,
                            TopLevelComment = new Comment
                            {
                                Id = c.Id,
                                Snippet = new CommentSnippet { TextOriginal = c.Text, TextDisplay = c.Text, AuthorDisplayName = c.Author, UpdatedAt = c.UpdatedAt }
                            }
                        }
                    });
                }
                if (offset + pageSize < all.Count)
                {
                    response.NextPageToken = (offset + pageSize).ToString();
                }
                return response;
            }
        }

        public class InsertRequest
        {
            private readonly YouTubeService m_service;
            private readonly CommentThread m_body;

            internal InsertRequest(YouTubeService service, CommentThread body)
            {
                m_service = service;
                m_body = body;
            }

            public CommentThread Execute()
            {
                // The same body object comes back with its ids, author and time filled in, where
                // the real client returns a new object built from the server's answer.
                string user = m_service.RequireUser();
                string videoId = m_body.Snippet.VideoId;
                if (LocalStore.LoadVideo(videoId) == null)
                {
                    throw new GoogleApiException("youtube", "Video not found: " + videoId);
                }
                StoredComment comment = new StoredComment
                {
                    Id = LocalStore.NewId(),
                    Text = m_body.Snippet.TopLevelComment.Snippet.TextOriginal,
                    Author = user,
                    UpdatedAt = DateTime.Now
                };
                LocalStore.AddComment(videoId, comment);
                m_body.Id = comment.Id;
                m_body.Snippet.TopLevelComment.Id = comment.Id;
                m_body.Snippet.TopLevelComment.Snippet.TextDisplay = comment.Text;
                m_body.Snippet.TopLevelComment.Snippet.AuthorDisplayName = user;
                m_body.Snippet.TopLevelComment.Snippet.UpdatedAt = comment.UpdatedAt;
                return m_body;
            }
        }
    }

    public class ChannelsResource
    {
        private readonly YouTubeService m_service;

        internal ChannelsResource(YouTubeService service)
        {
            m_service = service;
        }

        public ListRequest List(string part)
        {
            return new ListRequest(m_service);
        }

        public class ListRequest
        {
            private readonly YouTubeService m_service;

            internal ListRequest(YouTubeService service)
            {
                m_service = service;
            }

            public bool? Mine { get; set; }

            /// <summary>With Mine: the signed-in user's channel.</summary>
            public ChannelListResponse Execute()
            {
                ChannelListResponse response = new ChannelListResponse { Items = new List<Channel>() };
                // The channel id is the machine's user name, not a real channel id, and without
                // Mine the list is empty where the real request needs some filter.
                if (Mine == true)
                {
                    string user = m_service.RequireUser();
                    response.Items.Add(new Channel { Id = user, Snippet = new ChannelSnippet { Title = user } });
                }
                return response;
            }
        }
    }

    public class PlaylistItemsResource
    {
        private readonly YouTubeService m_service;

        internal PlaylistItemsResource(YouTubeService service)
        {
            m_service = service;
        }

        public ListRequest List(string part)
        {
            return new ListRequest();
        }

        public class ListRequest
        {
            public string PlaylistId { get; set; }

            /// <summary>The stored videos listed in playlists/&lt;PlaylistId&gt;.txt.</summary>
            public PlaylistItemListResponse Execute()
            {
                // All listed videos come back in one response with no page token, while the real
                // API pages playlist items, five by default.
                PlaylistItemListResponse response = new PlaylistItemListResponse { Items = new List<PlaylistItem>() };
                foreach (string id in LocalStore.LoadPlaylist(PlaylistId))
                {
                    StoredVideo v = LocalStore.LoadVideo(id);
                    if (v != null)
                    {
                        response.Items.Add(new PlaylistItem
                        {
                            Snippet = new PlaylistItemSnippet { Title = v.Title, ChannelTitle = v.ChannelTitle, ResourceId = new ResourceId { VideoId = v.Id }, Thumbnails = YouTubeService.Thumbnails(v.Id) }
                        });
                    }
                }
                return response;
            }
        }
    }
}
