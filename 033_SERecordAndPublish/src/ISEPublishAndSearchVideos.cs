/*
 * Declares a COM-visible, IUnknown-based contract that unmanaged callers use to sign in, upload,
 * search, and rate or comment on videos. Most members report an int status instead of throwing.
 * Results come back through ref parameters: single values as VARIANTs and lists as object arrays.
 */
using System;
using System.Runtime.InteropServices;

namespace SERecordAndPublish
{
    /// <summary>
    /// InterfaceIsIUnknown makes this a vtable-only interface with no IDispatch. The member order
    /// below is therefore the binary layout, so reordering or inserting members breaks
    /// already-compiled clients.
    /// </summary>
    [InterfaceType(ComInterfaceType.InterfaceIsIUnknown)]
    [Guid("4B9F58E0-0A73-41F5-AF7B-30BA7AD04FCC")]
    [ComVisible(true)]
    public interface ISEPublishAndSearchVideos
    {
        int GetAuthURL(bool bKeepSignedIn, [MarshalAs(UnmanagedType.Struct)] ref object strAuthURL);
        int SetAccessCode(String strAccessCode);
        int Login(String strUserName, String strPassword, bool bKeepLoggedIn);
        int Logout();
        int IsLoggedIn(ref bool bLoggedIn, [MarshalAs(UnmanagedType.Struct)] ref object strUserName, [MarshalAs(UnmanagedType.Struct)] ref object strUserFullName);
        int Upload(String strFileName, ref object[] strTags, String strDesc, String strKeyword, String strPrivate, String strTitle, String strFeaturedVidTag);
        int Search(String strTag);
        /// <summary>
        /// Progress and URL are returned as VARIANTs, while completion and failure come back as two
        /// separate bool out flags.
        /// </summary>
        int GetProgress([MarshalAs(UnmanagedType.Struct)] ref object nProgress, ref bool bComplete, [MarshalAs(UnmanagedType.Struct)] ref object strUrl, ref bool bFailed);
        int CancelUpload();
        int SearchVideos(String strKey, ref object[] pVidData, ref bool bHasMore, String strFeaturedVidTag, bool bQuality, bool bRating, bool bViewCount, bool bUploadedToday, bool bUpldWeek, bool bUpldMonth, bool bUpldFromSE);
        int GetPrev(ref object[] pVidData);
        int GetNext(ref object[] pVidData, ref bool bHasMore);
        int GetComments(String strVidID, bool bRefresh, ref object[] pVidData);
        int RemoveCachedComment(String strVidID);
        int PostComment(String strVideoID, String strComment);
        int AddLike(String strVideoID);
        int AddDislike(String strVideoID);
        int FlagAsInappropriate(String strVideoID);
        /// <summary>
        /// Unlike most members, this returns bool directly and takes an int code as input.
        /// </summary>
        bool IsLoginErrorDuetoNonLinkedYouTubeAccount(int nErr);
        void SetKeepMeSignedIn(bool bKeepSignedIn);
        bool GetKeepMeSignedIn();
        int GetAdditionalVideoData(String strVidID, ref object[] pVideoData);
        void GetYouTubeClientID(ref object strClientID);
        void RedirectTobrowser(String strReturnString);
    }
}
