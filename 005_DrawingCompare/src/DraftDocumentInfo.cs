using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Drawing;
using System.Drawing.Imaging;
using SolidEdge.Draft.Interop;

namespace DrawingCompare
{
    /// <summary>
    /// Tracking instance of the Solid edge Draft document with additional parameters.
    /// </summary>
    public class DraftDocumentInfo
    {
        /// <summary>
        /// Path of the file.
        /// </summary>
        public string FilePath { get; private set; }

        /// <summary>
        /// File size in KB.
        /// </summary>
        public float FileSize { get; private set; }

        /// <summary>
        /// File version.
        /// </summary>
        public string FileVersion { get; private set; }

        /// <summary>
        /// Saved date.
        /// </summary>
        public DateTime SavedDate { get; private set; }

        /// <summary>
        /// Sheets in the document.
        /// </summary>
        public List<string> Sheets { get; private set; }

        /// <summary>
        /// Index in the combo box.
        /// </summary>
        public int FileIndex { get; set; }

        /// <summary>
        /// Opened <see cref="DraftDocument"/>.
        /// </summary>
        public DraftDocument DraftDocument { get; set; }
        /// <summary>
        /// Document background color.
        /// </summary>
        public int BackgroundColor { get; set; }
        /// <summary>
        /// Create instance of <see cref="DraftDocumentInfo"/>.
        /// </summary>
        /// <param name="filePath">Path to the file.</param>
        /// <param name="fileIndex">Index in the ComboBox.</param>
        /// <param name="draftDoc">Opened <see cref="DraftDocument"/>.</param>
        public DraftDocumentInfo(string filePath, int fileIndex, DraftDocument draftDoc)
        {
            DraftDocument = draftDoc;
            FileIndex = fileIndex;
            FilePath = filePath;
            Sheets = new List<string>();
            SavedDate = System.IO.File.GetLastWriteTime(FilePath);
            // Bytes divided by 1024, so 2048 bytes become 2.0.
            FileSize = (float)new System.IO.FileInfo(FilePath).Length / 1024;
            FileVersion = DraftDocument.LastSavedVersion;
        }

        public Bitmap GetBitmapFromSheet(string sheetName, int nResolution)
        {
            // Always renders through the document's first window, changing its active sheet and
            // window state.
            SheetWindow active_window = DraftDocument.Windows.Item(1) as SheetWindow;
            BackDrop backDrop = active_window.Backdrop;


            /// customcolor has to be converted into alpha format in order to conirm equality later
            var createAlphaFormat =
                Enumerable.Reverse(
                    BitConverter.GetBytes(backDrop.CustomSheetColor << 8)
                        .ToArray());
            BackgroundColor = BitConverter.ToInt32(createAlphaFormat.ToArray(), 0);

            SheetGroups sg = DraftDocument.SheetGroups;
            /// actual sheets
            List<SheetGroup> sheetGrouplist = new List<SheetGroup>();
            foreach (SheetGroup oShtGrp in sg)
            {
                sheetGrouplist.Add(oShtGrp);
            }
            var sheets = new List<Sheet>();

            foreach (SheetGroup group in sheetGrouplist)
            {
                foreach (Sheet sheetSample in group.Sheets)
                {
                    sheets.Add(sheetSample);
                }
            }

            // Throws InvalidOperationException when no sheet has this name; the first match wins
            // if names repeat.
            var sheet = sheets.First(l => l.Name == sheetName);

            active_window.ActiveSheet = sheet;

            active_window.WindowState = 2; // maximized
            active_window.FitEx(SheetFitConstants.igFitAll);

            // A unique name prevents parallel renders from overwriting each other's file.
            string fileName = Path.Combine(Path.GetTempPath(), System.Guid.NewGuid().ToString() + ".bmp");

            SheetSetup oSheetSetup = sheet.SheetSetup;
            // The sheet size is multiplied by 1000 to give millimetres for SaveAsImage.
            double sheetWidthInMM = oSheetSetup.SheetWidth * 1000;
            double sheetHeightInMM = oSheetSetup.SheetHeight * 1000;
            // Resolution step mapping: 0 gives 2, 1 gives 5, 2 gives 8.
            nResolution = 2 + 3 * nResolution;

            try
            {
                active_window.SaveAsImage(fileName, sheetWidthInMM, sheetHeightInMM, nResolution, Type.Missing, SolidEdge.Framework.Interop.SeImageQualityType.seImageQualityHigh, false);
            }
            catch (OutOfMemoryException)
            {
                throw new DrawingCompareException(
                    $"{Properties.Resources.notEnoughMemoryError} {FileIndex}.");
            }

            // Loading from a memory copy leaves the temp file unlocked, so it can be deleted
            // straight after.
            Bitmap image = new Bitmap(new MemoryStream(File.ReadAllBytes(fileName)));

            try
            {
                // Failure to delete is ignored so a leftover temp file does not stop the
                // comparison.
                File.Delete(fileName);
            }
            catch { }

            return image;
        }
    }
}
