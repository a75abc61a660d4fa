/*
 * Opens two Solid Edge draft files through the automation application and keeps each one's details
 * in a first or a second DraftDocumentInfo slot. It then compares a chosen sheet from each file as
 * a bitmap. Callers are expected to run GetLoadedDocuments first, so that loadedFiles records the
 * drafts the user already had open. InitFileInfo then opens files read-only and adds their paths
 * to openedFiles. Compare needs both slots filled: it renders the two sheets, crops them to a
 * shared drawing area and passes them to the viewers and to the difference computation, and
 * CloseDocuments closes only drafts this class opened that were not open beforehand.
 */
using DrawingCompare.Properties;
using System;
using System.Collections.Generic;
using System.Drawing;
using SolidEdgeGlobalConstants = SolidEdge.Framework.Interop.ApplicationGlobalConstants;

namespace DrawingCompare
{
    public class DrawingCompareManager
    {
        private const float seApplicationGlobalSessionDraftOpenInactive = 60f;

        /// <summary>
        /// Full paths of the drafts that were already open; GetLoadedDocuments fills this list, and
        /// it stays null until that runs, so the close methods need that call first.
        /// </summary>
        List<string> loadedFiles;
        /// <summary>
        /// Paths passed to InitFileInfo; duplicates collapse and entries are never removed, so
        /// CloseDocuments considers every file ever loaded here.
        /// </summary>
        HashSet<string> openedFiles;

        DraftDocumentInfo m_firstFileInfo;
        DraftDocumentInfo m_secondFileInfo;

        SolidEdge.Framework.Interop.Application m_application;

        public SolidEdge.Framework.Interop.Application Application { get; set; }

        public Bitmap ResultPicture { get; private set; }

        /// <summary>
        /// The size, version and date getters read the slot as it is, while the path getters alone
        /// return an empty string when nothing is loaded.
        /// </summary>
        public float FirstFileSize { get { return m_firstFileInfo.FileSize; } }
        public string FirstFileVersion { get { return m_firstFileInfo.FileVersion; } }
        public DateTime FirstFileSavedDate { get { return m_firstFileInfo.SavedDate; } }
        public string FirstFilePath { get { return m_firstFileInfo == null ? string.Empty : m_firstFileInfo.FilePath; } }

        public float SecondFileSize { get { return m_secondFileInfo.FileSize; } }
        public string SecondFileVersion { get { return m_secondFileInfo.FileVersion; } }
        public DateTime SecondFileSavedDate { get { return m_secondFileInfo.SavedDate; } }
        public string SecondFilePath { get { return m_secondFileInfo == null ? string.Empty : m_secondFileInfo.FilePath; } }

        public DrawingCompareManager(SolidEdge.Framework.Interop.Application application)
        {
            openedFiles = new HashSet<string>();
            m_application = application;
        }

        /// <summary>
        /// Rebuilds the list on every call, so it reflects only the drafts open at that moment;
        /// documents that are not drafts are skipped.
        /// </summary>
        public void GetLoadedDocuments()
        {
            loadedFiles = new List<string>();
            if (m_application != null && m_application.Documents.Count > 0)
            {
                foreach (var document in m_application.Documents)
                {
                    if (document is SolidEdge.Draft.Interop.DraftDocument)
                    {
                        loadedFiles.Add((document as SolidEdge.Draft.Interop.DraftDocument).FullName);
                    }
                }
            }
        }

        /// <summary>
        /// A draft is closed without saving only when its path was opened through InitFileInfo and
        /// was not in loadedFiles, so documents the user had open stay untouched.
        /// </summary>
        public void CloseDocuments()
        {
            if (m_application != null && m_application.Documents.Count > 0)
            {
                foreach (var document in m_application.Documents)
                {
                    if (document is SolidEdge.Draft.Interop.DraftDocument)
                    {
                        SolidEdge.Draft.Interop.DraftDocument draftDoc = document as SolidEdge.Draft.Interop.DraftDocument;
                        if (draftDoc != null && openedFiles.Contains(draftDoc.FullName) && !loadedFiles.Contains(draftDoc.FullName))
                        {
                            draftDoc.Close(false);
                        }
                    }
                }
            }
        }

        public void Compare(string firstFileSheetName, string secondFileSheetName, int nResolution,
            ImageBox firstImageBox, ImageBox secondImageBox, ImageBox differenceImageBox, out float differentPixelsPercent,
            out ImageWrapper imgWrapper)
        {
            // Each failure path disposes the bitmaps already created before it throws, so no
            // bitmap is left undisposed.
            Bitmap bmpFirst = m_firstFileInfo.GetBitmapFromSheet(firstFileSheetName, nResolution);
            if (bmpFirst == null)
            {
                throw new DrawingCompareException(Resources.genericErrorText);
            }
            Bitmap bmpSecond = m_secondFileInfo.GetBitmapFromSheet(secondFileSheetName, nResolution);
            if (bmpSecond == null)
            {
                bmpFirst.Dispose();
                throw new DrawingCompareException(Resources.genericErrorText);
            }
            // Two sheets can only be compared pixel by pixel if they render to the same width and
            // height.
            if (bmpFirst.Width != bmpSecond.Width || bmpFirst.Height != bmpSecond.Height)
            {
                bmpFirst.Dispose();
                bmpSecond.Dispose();
                throw new DrawingCompareException(Resources.err_SheetsDifferentSizeMessage);
            }

            // Rebuilding the colour from R, G and B alone gives a fully opaque colour, so cropping
            // and the viewers use the background without the alpha the stored integer carries.
            Color backColor = Color.FromArgb(m_firstFileInfo.BackgroundColor);
            Color defineBackColor = Color.FromArgb(backColor.R, backColor.G, backColor.B);
            // Each rectangle bounds the content that differs from the background in one bitmap;
            // the third argument is that bitmap's total pixel count.
            Rectangle firstRect = ImageWrapper.GetCropCoordinates(bmpFirst, defineBackColor.ToArgb(), bmpFirst.Width * bmpFirst.Height);
            Rectangle secondRect = ImageWrapper.GetCropCoordinates(bmpSecond, defineBackColor.ToArgb(), bmpSecond.Width * bmpSecond.Height);

            // Takes the smaller origin and the farther edges. For example, rectangles (10,20,100,50)
            // and (15,5,90,80) give (10,5,100,80).
            int xPos = Math.Min(firstRect.X, secondRect.X);
            int yPos = Math.Min(firstRect.Y, secondRect.Y);
            int width = Math.Max(firstRect.Right, secondRect.Right) - xPos;
            int height = Math.Max(firstRect.Bottom, secondRect.Bottom) - yPos;

            // Clone replaces the full-size bitmaps, which are then disposed; the cropped copies are
            // what the viewers take over.
            Bitmap fullFirst = bmpFirst;
            Bitmap fullSecond = bmpSecond;
            bmpFirst = fullFirst.Clone(new Rectangle(xPos, yPos, width, height), fullFirst.PixelFormat);
            bmpSecond = fullSecond.Clone(new Rectangle(xPos, yPos, width, height), fullSecond.PixelFormat);
            fullFirst.Dispose();
            fullSecond.Dispose();
            Bitmap bmpDiff = null;
            differentPixelsPercent = 0f;

            // OR-ing with 0xff000000 sets the alpha byte to fully opaque, matching the opaque
            // background used for cropping. The return value is the share of differing pixels, and
            // bmpDiff receives the difference image.
            differentPixelsPercent = CompareUtil.Compare(bmpFirst, bmpSecond, ImageWrapper.FirstFileDefaultColor, ImageWrapper.SecondFileDefaultColor,
                m_firstFileInfo.BackgroundColor | unchecked((int)0xff000000), ImageWrapper.BackgroundDefaultColor, out bmpDiff);
            // The viewers take the cropped bitmaps even when the difference image is missing and
            // an exception follows; ImageBox.DeleteImage later disposes them.
            firstImageBox.SetImage(bmpFirst, defineBackColor);
            secondImageBox.SetImage(bmpSecond, defineBackColor);
            if (bmpDiff == null)
            {
                throw new DrawingCompareException(Resources.genericErrorText);
            }

            imgWrapper = new ImageWrapper(bmpDiff);
        }

        /// <summary>
        /// fileIndex 1 fills the first slot and 2 fills the second; any other value does nothing.
        /// The path is added to openedFiles before opening, so it is recorded even if the open
        /// throws.
        /// </summary>
        public void InitFileInfo(string filePath, int fileIndex, SolidEdge.Framework.Interop.Application application)
        {
            switch (fileIndex)
            {
                case 1:
                    if (m_firstFileInfo != null)
                    {
                        m_firstFileInfo = null;
                    }
                    openedFiles.Add(filePath);
                    initFileInfo(filePath,fileIndex, out m_firstFileInfo, application);
                    break;
                case 2:
                    if (m_secondFileInfo != null)
                    {
                        m_secondFileInfo = null;
                    }
                    openedFiles.Add(filePath);
                    initFileInfo(filePath, fileIndex, out m_secondFileInfo, application);
                    break;
            }
        }

        /// <summary>
        /// Names come in the order initFileInfo found them, sheet group by sheet group.
        /// </summary>
        public List<string> GetFirstFileSheetNames()
        {
            return m_firstFileInfo.Sheets;
        }

        public List<string> GetSecondFileSheetNames()
        {
            return m_secondFileInfo.Sheets;
        }

        /// <summary>
        /// Only drops the reference; the draft stays open in Solid Edge until CloseDocuments closes
        /// it.
        /// </summary>
        public void ClearFirstFileData()
        {
            m_firstFileInfo = null;
        }

        public void ClearSecondFileData()
        {
            m_secondFileInfo = null;
        }

        /// <summary>
        /// Skips the close when the draft was open before this class loaded it, so a document the
        /// user opened is not closed.
        /// </summary>
        private void closeFirstDocument()
        {
            if (m_firstFileInfo != null && !loadedFiles.Contains(m_firstFileInfo.FilePath))
            {
                m_firstFileInfo.DraftDocument.Close(false);
            }
        }

        private void closeSecondDocument()
        {
            if (m_secondFileInfo != null && !loadedFiles.Contains(m_secondFileInfo.FilePath))
            {
                m_secondFileInfo.DraftDocument.Close(false);
            }
        }

        /// <summary>
        /// Saves the session parameter that makes drafts open inactive, sets it to true for this
        /// open, and restores the saved value afterwards.
        /// </summary>
        private void initFileInfo(string filePath,int fileIndex, out DraftDocumentInfo fileInfo, SolidEdge.Framework.Interop.Application application)
        {
            SolidEdge.Draft.Interop.DraftDocument draftDocument = null;
            object autoOpenValue = null;
            application.GetGlobalParameter(SolidEdgeGlobalConstants.seApplicationGlobalSessionDraftOpenInactive, ref autoOpenValue);
            application.SetGlobalParameter(SolidEdgeGlobalConstants.seApplicationGlobalSessionDraftOpenInactive, true);
            ulong optionFlags = 1;
            // Documents.Open receives a single string made of the path, "ReadOnlyAllLevels" and
            // the option flag, separated by line-feed characters (code 10).
            String newLine = Convert.ToChar(10).ToString();
            draftDocument = (SolidEdge.Draft.Interop.DraftDocument)(application.Documents.Open(filePath +
                newLine + "ReadOnlyAllLevels" + newLine + optionFlags));
            m_application.SetGlobalParameter(SolidEdgeGlobalConstants.seApplicationGlobalSessionDraftOpenInactive, autoOpenValue);
            fileInfo = new DraftDocumentInfo(filePath, fileIndex, draftDocument);
            // Sheet groups whose Sheets collection is null are skipped; every sheet name from the
            // other groups is appended in collection order.
            foreach (var group in draftDocument.SheetGroups)
            {
                var sheets = group.Sheets;
                if (sheets == null) continue;
                foreach (SolidEdge.Draft.Interop.Sheet s in group.Sheets)
                {
                    fileInfo.Sheets.Add(s.Name);
                }
            }
        }
    }
}
