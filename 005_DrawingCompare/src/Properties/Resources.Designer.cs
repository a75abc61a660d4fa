//------------------------------------------------------------------------------
// Strongly typed access to Properties/Resources.resx (the add-in's own strings and toolbar
// bitmaps), in the form the resource designer writes it.
//------------------------------------------------------------------------------

namespace DrawingCompare.Properties {
    using System;


    [global::System.CodeDom.Compiler.GeneratedCodeAttribute("System.Resources.Tools.StronglyTypedResourceBuilder", "17.0.0.0")]
    [global::System.Diagnostics.DebuggerNonUserCodeAttribute()]
    [global::System.Runtime.CompilerServices.CompilerGeneratedAttribute()]
    internal partial class Resources {

        private static global::System.Resources.ResourceManager resourceMan;

        private static global::System.Globalization.CultureInfo resourceCulture;

        [global::System.Diagnostics.CodeAnalysis.SuppressMessageAttribute("Microsoft.Performance", "CA1811:AvoidUncalledPrivateCode")]
        internal Resources() {
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Resources.ResourceManager ResourceManager {
            get {
                if (object.ReferenceEquals(resourceMan, null)) {
                    global::System.Resources.ResourceManager temp = new global::System.Resources.ResourceManager("DrawingCompare.Properties.Resources", typeof(Resources).Assembly);
                    resourceMan = temp;
                }
                return resourceMan;
            }
        }

        [global::System.ComponentModel.EditorBrowsableAttribute(global::System.ComponentModel.EditorBrowsableState.Advanced)]
        internal static global::System.Globalization.CultureInfo Culture {
            get {
                return resourceCulture;
            }
            set {
                resourceCulture = value;
            }
        }

        internal static System.Drawing.Bitmap CompDV_Area {
            get {
                object obj = ResourceManager.GetObject("CompDV_Area", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CompDV_Compare {
            get {
                object obj = ResourceManager.GetObject("CompDV_Compare", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CompDV_Fit {
            get {
                object obj = ResourceManager.GetObject("CompDV_Fit", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CompDV_Pan {
            get {
                object obj = ResourceManager.GetObject("CompDV_Pan", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CompDV_Save {
            get {
                object obj = ResourceManager.GetObject("CompDV_Save", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        internal static System.Drawing.Bitmap CompDV_Zoom {
            get {
                object obj = ResourceManager.GetObject("CompDV_Zoom", resourceCulture);
                return ((System.Drawing.Bitmap)(obj));
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Compares two drawings sheet by sheet.
        /// </summary>
        internal static string addinButtonDescription {
            get {
                return ResourceManager.GetString("addinButtonDescription", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Compare Drawings.
        /// </summary>
        internal static string addinButtonLabel {
            get {
                return ResourceManager.GetString("addinButtonLabel", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Compare Drawings.
        /// </summary>
        internal static string addinButtonText {
            get {
                return ResourceManager.GetString("addinButtonText", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Compare Drawings.
        /// </summary>
        internal static string addinCategoryName {
            get {
                return ResourceManager.GetString("addinCategoryName", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Compare Drawings.
        /// </summary>
        internal static string addinCommandBarName {
            get {
                return ResourceManager.GetString("addinCommandBarName", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Bitmap files (*.bmp)|*.bmp.
        /// </summary>
        internal static string bmpFilesFilter {
            get {
                return ResourceManager.GetString("bmpFilesFilter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Custom Color.
        /// </summary>
        internal static string customColor {
            get {
                return ResourceManager.GetString("customColor", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Different pixels: .
        /// </summary>
        internal static string differentPixelsPrefix {
            get {
                return ResourceManager.GetString("differentPixelsPrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The saved comparison is incomplete: its original, new and difference images must lie in the same folder..
        /// </summary>
        internal static string err_OpenComparisonNotExistsMessage {
            get {
                return ResourceManager.GetString("err_OpenComparisonNotExistsMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to This file is already chosen as the other drawing. Choose another file..
        /// </summary>
        internal static string err_SameFileMessage {
            get {
                return ResourceManager.GetString("err_SameFileMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The sheets have different sizes and cannot be compared..
        /// </summary>
        internal static string err_SheetsDifferentSizeMessage {
            get {
                return ResourceManager.GetString("err_SheetsDifferentSizeMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The file has the wrong type..
        /// </summary>
        internal static string err_WrongFileMessage {
            get {
                return ResourceManager.GetString("err_WrongFileMessage", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to New file of the saved comparison.
        /// </summary>
        internal static string exComparisonNewFileTitel {
            get {
                return ResourceManager.GetString("exComparisonNewFileTitel", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Original file of the saved comparison.
        /// </summary>
        internal static string exComparisonOriginaFileTitel {
            get {
                return ResourceManager.GetString("exComparisonOriginaFileTitel", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 1 last saved: .
        /// </summary>
        internal static string file1LastSavedPrefix {
            get {
                return ResourceManager.GetString("file1LastSavedPrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 1 size: .
        /// </summary>
        internal static string file1SizePrefix {
            get {
                return ResourceManager.GetString("file1SizePrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 1 version: .
        /// </summary>
        internal static string file1VersionPrefix {
            get {
                return ResourceManager.GetString("file1VersionPrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 2 last saved: .
        /// </summary>
        internal static string file2LastSavedPrefix {
            get {
                return ResourceManager.GetString("file2LastSavedPrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 2 size: .
        /// </summary>
        internal static string file2SizePrefix {
            get {
                return ResourceManager.GetString("file2SizePrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 2 version: .
        /// </summary>
        internal static string file2VersionPrefix {
            get {
                return ResourceManager.GetString("file2VersionPrefix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The file could not be read..
        /// </summary>
        internal static string fileReadError {
            get {
                return ResourceManager.GetString("fileReadError", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to  KB.
        /// </summary>
        internal static string fileSizeMeasurementUnits {
            get {
                return ResourceManager.GetString("fileSizeMeasurementUnits", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 1.
        /// </summary>
        internal static string firstFileTitle {
            get {
                return ResourceManager.GetString("firstFileTitle", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to The drawings could not be compared..
        /// </summary>
        internal static string genericErrorText {
            get {
                return ResourceManager.GetString("genericErrorText", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to More Colors....
        /// </summary>
        internal static string moreColors {
            get {
                return ResourceManager.GetString("moreColors", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to There is not enough memory to render the sheet of file.
        /// </summary>
        internal static string notEnoughMemoryError {
            get {
                return ResourceManager.GetString("notEnoughMemoryError", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Draft Documents (*.dft)|*.dft.
        /// </summary>
        internal static string openDFTFileFilter {
            get {
                return ResourceManager.GetString("openDFTFileFilter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Saved comparisons|*.
        /// </summary>
        internal static string openResultsFilter {
            get {
                return ResourceManager.GetString("openResultsFilter", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to _diff.
        /// </summary>
        internal static string saveDiffSufix {
            get {
                return ResourceManager.GetString("saveDiffSufix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to _new.
        /// </summary>
        internal static string saveNewSufix {
            get {
                return ResourceManager.GetString("saveNewSufix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to _original.
        /// </summary>
        internal static string saveOriginalSufix {
            get {
                return ResourceManager.GetString("saveOriginalSufix", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 2.
        /// </summary>
        internal static string secondFileTitle {
            get {
                return ResourceManager.GetString("secondFileTitle", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Black.
        /// </summary>
        internal static string strBlack {
            get {
                return ResourceManager.GetString("strBlack", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Blue.
        /// </summary>
        internal static string strBlue {
            get {
                return ResourceManager.GetString("strBlue", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Green.
        /// </summary>
        internal static string strGreen {
            get {
                return ResourceManager.GetString("strGreen", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Red.
        /// </summary>
        internal static string strRed {
            get {
                return ResourceManager.GetString("strRed", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to White.
        /// </summary>
        internal static string strWhite {
            get {
                return ResourceManager.GetString("strWhite", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Yellow.
        /// </summary>
        internal static string strYellow {
            get {
                return ResourceManager.GetString("strYellow", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to All Views.
        /// </summary>
        internal static string viewMode_AllViews {
            get {
                return ResourceManager.GetString("viewMode_AllViews", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Differences Only.
        /// </summary>
        internal static string viewMode_DifferencesOnly {
            get {
                return ResourceManager.GetString("viewMode_DifferencesOnly", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 1 Only.
        /// </summary>
        internal static string viewMode_File1Only {
            get {
                return ResourceManager.GetString("viewMode_File1Only", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to File 2 Only.
        /// </summary>
        internal static string viewMode_File2Only {
            get {
                return ResourceManager.GetString("viewMode_File2Only", resourceCulture);
            }
        }

        /// <summary>
        ///   Looks up a localized string similar to Information Only.
        /// </summary>
        internal static string viewMode_InformationOnly {
            get {
                return ResourceManager.GetString("viewMode_InformationOnly", resourceCulture);
            }
        }
    }
}
