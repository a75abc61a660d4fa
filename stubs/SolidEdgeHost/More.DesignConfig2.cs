// Stand-in (CAD host) for 002_GardeFen's rules engine and host helpers: the members they call beside
// those of More.DesignConfig.cs.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.Collections;
    using System.Globalization;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;
    using SED = SolidEdge.Draft.Interop;

    public partial class Properties
    {
        /// <summary>The numeric ids of the standard properties in each set, as the host's property-id constants number them.</summary>
        private static readonly Dictionary<string, Dictionary<int, string>> Ids = new Dictionary<string, Dictionary<int, string>>
        {
            ["SummaryInformation"] = new Dictionary<int, string> { [2] = "Title", [3] = "Subject", [4] = "Author", [5] = "Keywords", [6] = "Comments" },
            ["DocumentSummaryInformation"] = new Dictionary<int, string> { [2] = "Category", [14] = "Manager", [15] = "Company" },
            ["ExtendedSummaryInformation"] = new Dictionary<int, string> { [7] = "Status", [8] = "Username" },
            ["ProjectInformation"] = new Dictionary<int, string> { [2] = "Document Number", [3] = "Revision", [4] = "Project Name" },
            ["MechanicalModeling"] = new Dictionary<int, string> { [3] = "Material" },
        };

        public SEF.Property PropertyByID(object PropertyID)
        {
            if (!Ids.TryGetValue(Name, out var names)) return null;
            if (!names.TryGetValue(Convert.ToInt32(PropertyID), out var name)) return null;
            return Find(name);
        }
    }

    public partial class View
    {
        /// <summary>The stand-in draws no model: the image is a blank white picture of the asked size
        /// (640 x 480 pixels when none is given), in the format the file extension names.</summary>
        public void SaveAsImage(string FileName, object Width = null, object Height = null, object AltViewStyle = null, object Resolution = null, object ColorDepth = null, SEF.SeImageQualityType ImageQuality = SEF.SeImageQualityType.seImageQualityLow, bool Invert = false)
        {
            int width = Pixels(Width, 640), height = Pixels(Height, 480);
            using (var bitmap = new System.Drawing.Bitmap(width, height))
            {
                using (var g = System.Drawing.Graphics.FromImage(bitmap)) g.Clear(System.Drawing.Color.White);
                string ext = System.IO.Path.GetExtension(FileName).ToLowerInvariant();
                var format = ext == ".jpg" || ext == ".jpeg" ? System.Drawing.Imaging.ImageFormat.Jpeg
                    : ext == ".bmp" ? System.Drawing.Imaging.ImageFormat.Bmp
                    : ext == ".tif" || ext == ".tiff" ? System.Drawing.Imaging.ImageFormat.Tiff
                    : System.Drawing.Imaging.ImageFormat.Png;
                bitmap.Save(FileName, format);
            }
        }

        private static int Pixels(object value, int fallback)
        {
            if (value == null || value is System.Reflection.Missing) return fallback;
            try { int n = Convert.ToInt32(value); return n > 0 ? n : fallback; } catch (FormatException) { return fallback; } catch (InvalidCastException) { return fallback; }
        }
    }

    public partial class Application
    {
        /// <summary>The stand-in runs no work of its own in the background, so it is always idle.</summary>
        [System.Runtime.CompilerServices.IndexerName("Default")]
        public bool this[int State] => State == (int)SEF.SeAppIdleConstants.seAppIdleConstantsWaitingIdle;
    }

    public partial class Reference
    {
        /// <summary>The stand-in's references are made on an occurrence's entity, so the occurrence is its parent.</summary>
        public object ImmediateParent => Parent;
    }

    public partial class Variable
    {
        /// <summary>A suppressed variable keeps its value; the stand-in has no features for it to switch off.</summary>
        public bool Suppress { get; set; }
    }

    public partial class Occurrence
    {
        public SEF.Application Application => assembly.Application;

        private readonly Dictionary<string, string> customProperties = new Dictionary<string, string>(StringComparer.OrdinalIgnoreCase);

        /// <summary>The occurrence's custom properties; reading one it does not have fails, as the host does.</summary>
        [System.Runtime.CompilerServices.IndexerName("CustomPropertyValue")]
        public string this[string CustomPropertyName]
        {
            get => customProperties.TryGetValue(CustomPropertyName, out var value) ? value : throw new ArgumentException("No custom property " + CustomPropertyName + " on occurrence " + Name + ".");
            set => customProperties[CustomPropertyName] = value;
        }
    }

    public partial class Occurrences
    {
        public object Parent => assembly;
    }

    public partial class Sheets
    {
        /// <summary>The draft document the sheets belong to (the background sheets have none of their own).</summary>
        internal DraftDocument Owner { get; set; }
    }

    /// <summary>The sheet's drawing content beside its lines and texts: line strings and circles are
    /// kept as "line x1 y1 x2 y2" and "circle x y r" entries of Content; the stand-in has no drawing
    /// views and no layers.</summary>
    public partial class Sheet : SED.LineStrings2d, SED.Circles2d
    {
        internal DraftDocument Owner { get; set; }

        public SEF.Application Application => Owner?.Application;

        public object Parent => Owner;

        public SED.DrawingViews DrawingViews { get; } = new NoDrawingViews();

        public SED.LineStrings2d LineStrings2d => this;

        public SED.Circles2d Circles2d => this;

        public SEF.Layers Layers { get; } = new NoLayers();

        public SED.Sheet Background { get; set; }

        public bool BackgroundVisible { get; set; }

        public void ArrangeDimensionsInSelectSet(double Spacing, bool Stack)
        {
        }

        object SED.LineStrings2d.AddByPoints(int NumPoints, ref Array Points)
        {
            var xy = Points.Cast<object>().Select(Convert.ToDouble).ToArray();
            for (int i = 1; i < NumPoints && 2 * i + 1 < xy.Length; i++)
            {
                Content.Add(string.Format(CultureInfo.InvariantCulture, "line {0} {1} {2} {3}", xy[2 * i - 2], xy[2 * i - 1], xy[2 * i], xy[2 * i + 1]));
            }
            return null;
        }

        object SED.Circles2d.AddByCenterRadius(double x, double y, double Radius)
        {
            Content.Add(string.Format(CultureInfo.InvariantCulture, "circle {0} {1} {2}", x, y, Radius));
            return null;
        }
    }

    public partial class SheetSetup
    {
        public SED.PaperSizeConstants SheetSizeOption { get; set; } = SED.PaperSizeConstants.igCustomSheetSize;
    }

    [System.Reflection.DefaultMember("Item")]
    public class NoDrawingViews : SED.DrawingViews
    {
        public int Count => 0;

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();

        public SED.DrawingView Item(object Index) => throw new ArgumentOutOfRangeException(nameof(Index), "The stand-in places no drawing views.");
    }

    public class NoLayers : SEF.Layers
    {
        public int Count => 0;

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();
    }

    /// <summary>The sections of a draft: the working section holds its sheets; the stand-in has no background sheets.</summary>
    public class DraftSections : SED.Sections
    {
        private readonly DraftDocument document;

        internal DraftSections(DraftDocument document)
        {
            this.document = document;
        }

        public int Count => 2;

        public IEnumerator GetEnumerator() => new[] { WorkingSection, BackgroundSection }.GetEnumerator();

        public SED.Section WorkingSection => new Section(document.WorkingSheets.List);

        public SED.Section BackgroundSection => new Section(new List<Sheet>());
    }

    public class Section : SED.Section, SED.SectionSheets
    {
        private readonly List<Sheet> sheets;

        internal Section(List<Sheet> sheets)
        {
            this.sheets = sheets;
        }

        public SED.SectionSheets Sheets => this;

        public int Count => sheets.Count;

        public IEnumerator GetEnumerator() => sheets.GetEnumerator();
    }

    public partial class EmptyList
    {
        SED.Section SED.Sections.WorkingSection => new Section(new List<Sheet>());

        SED.Section SED.Sections.BackgroundSection => new Section(new List<Sheet>());
    }

    /// <summary>The stand-in's bodies have no geometry: their computed volume, area and mass are zero.</summary>
    public partial class Model
    {
        private bool computed;
        private double density, accuracy;

        public void GetPhysicalProperties(out int Status, out double Density, out double Accuracy, out double Volume, out double Area, out double Mass, Array CenterOfGravity, Array CenterOfVolume, Array GlobalMomentsOfInteria, Array PrincipalMomentsOfInteria, Array PrincipalAxes, Array RadiiOfGyration, out double RelativeAccuracyAchieved)
        {
            Status = computed ? 1 : 0;
            Density = density;
            Accuracy = accuracy;
            Volume = Area = Mass = 0;
            RelativeAccuracyAchieved = accuracy;
        }

        public void ComputePhysicalProperties(double Density, double Accuracy, out double Volume, out double Area, out double Mass, Array CenterOfGravity, Array CenterOfVolume, Array GlobalMomentsOfInteria, Array PrincipalMomentsOfInteria, Array PrincipalAxes, Array RadiiOfGyration, out double RelativeAccuracyAchieved, out int Status)
        {
            density = Density;
            accuracy = Accuracy;
            computed = true;
            Volume = Area = Mass = 0;
            RelativeAccuracyAchieved = Accuracy;
            Status = 1;
        }
    }

    /// <summary>The stand-in's material table has no sheet-metal gauge tables: a document uses none,
    /// there is no default gauge file, no gauge validates and none can be applied; it has no
    /// internal components either.</summary>
    public partial class MatTable
    {
        public void GetPSMGaugeInfoForDoc(object pDocument, out string GaugeName, out string GaugeFilePath, out int MTLUsingExcel, out string MTLGaugeTableName, out int DOCUsingExcel, out string DOCGaugeTableName, out int CountBendRadiusValues, out int CountBendAngleValues, out int CountNFValues)
        {
            GaugeName = GaugeFilePath = MTLGaugeTableName = DOCGaugeTableName = "";
            MTLUsingExcel = DOCUsingExcel = CountBendRadiusValues = CountBendAngleValues = CountNFValues = 0;
        }

        public void GetDefaultGageFileName(out string GageFileName) => GageFileName = "";

        public bool PerformGageDataValidation(string GageFileName, string GageTableName, string GageName) => false;

        public void ApplyGageFromGageTableToDoc(object pDocument, string GageName, string GageTableName) =>
            throw new NotSupportedException("The host stand-in has no gauge tables.");

        public void ApplyGageFromGageTableToInternalComponents(object pAssemblyDocument, int NumComponents, ref Array Components, string GageName, string GageTableName) =>
            throw new NotSupportedException("The host stand-in has no gauge tables.");

        public void ApplyMaterialToInternalComponents(object pAssemblyDocument, int NumComponents, ref Array Components, string MaterialName, string LibraryName) =>
            throw new NotSupportedException("The host stand-in has no internal components.");
    }
}
