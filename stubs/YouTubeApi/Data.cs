// Stand-in for the data classes of the YouTube Data API v3 client (Google.Apis.YouTube.v3.Data),
// which is not served here. Only the classes and members that SERecordAndPublish uses.
using System;
using System.Collections.Generic;

namespace Google.Apis.YouTube.v3.Data
{
    /// <summary>
    /// Unlike the client library's data classes, which also carry ETag, Kind and many more
    /// properties, each class here holds only the members listed, so any other member of the real
    /// API is absent.
    /// </summary>
    public class Video
    {
        public string Id { get; set; }
        public VideoSnippet Snippet { get; set; }
        public VideoStatus Status { get; set; }
        public VideoStatistics Statistics { get; set; }
    }

    public class VideoSnippet
    {
        public string Title { get; set; }
        public string Description { get; set; }
        public IList<string> Tags { get; set; }
        public string CategoryId { get; set; }
        public string ChannelTitle { get; set; }
        public DateTime? PublishedAt { get; set; }
        public ThumbnailDetails Thumbnails { get; set; }
    }

    public class VideoStatus
    {
        public string PrivacyStatus { get; set; }
    }

    public class VideoStatistics
    {
        public ulong? ViewCount { get; set; }
        public ulong? LikeCount { get; set; }
        public ulong? DislikeCount { get; set; }
    }

    public class VideoListResponse
    {
        public IList<Video> Items { get; set; }
    }

    public class ThumbnailDetails
    {
        public Thumbnail Default__ { get; set; }
    }

    public class Thumbnail
    {
        public string Url { get; set; }
    }

    public class ResourceId
    {
        public string VideoId { get; set; }
    }

    public class SearchResult
    {
        public ResourceId Id { get; set; }
        public SearchResultSnippet Snippet { get; set; }
    }

    public class SearchResultSnippet
    {
        public string Title { get; set; }
        public string ChannelTitle { get; set; }
        public ThumbnailDetails Thumbnails { get; set; }
    }

    public class SearchListResponse
    {
        public IList<SearchResult> Items { get; set; }
        public string NextPageToken { get; set; }
        public string PrevPageToken { get; set; }
    }

    public class Comment
    {
        public string Id { get; set; }
        public CommentSnippet Snippet { get; set; }
    }

    public class CommentSnippet
    {
        public string TextOriginal { get; set; }
        public string TextDisplay { get; set; }
        public string AuthorDisplayName { get; set; }
        public DateTime? UpdatedAt { get; set; }
    }

    public class CommentThread
    {
        public string Id { get; set; }
        public CommentThreadSnippet Snippet { get; set; }
        public CommentThreadReplies Replies { get; set; }
    }

    public class CommentThreadSnippet
    {
        public string VideoId { get; set; }
        public Comment TopLevelComment { get; set; }
    }

    public class CommentThreadReplies
    {
        public IList<Comment> Comments { get; set; }
    }

    public class CommentThreadListResponse
    {
        public IList<CommentThread> Items { get; set; }
        public string NextPageToken { get; set; }
    }

    public class Channel
    {
        public string Id { get; set; }
        public ChannelSnippet Snippet { get; set; }
    }

    public class ChannelSnippet
    {
        public string Title { get; set; }
    }

    public class ChannelListResponse
    {
        public IList<Channel> Items { get; set; }
    }

    public class PlaylistItem
    {
        public PlaylistItemSnippet Snippet { get; set; }
    }

    public class PlaylistItemSnippet
    {
        public string Title { get; set; }
        public string ChannelTitle { get; set; }
        public ResourceId ResourceId { get; set; }
        public ThumbnailDetails Thumbnails { get; set; }
    }

    public class PlaylistItemListResponse
    {
        public IList<PlaylistItem> Items { get; set; }
    }

    public class VideoAbuseReport
    {
        public string VideoId { get; set; }
        public string ReasonId { get; set; }
    }
}
