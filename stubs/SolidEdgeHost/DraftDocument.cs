// Stand-in (CAD host): draft documents: sheets with their size and their content (lines, circles and
// texts in sheet coordinates, metres), drawn by SheetWindow.SaveAsImage as a plain picture.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Drawing.Imaging;
    using System.Globalization;
    using System.IO;
    using System.Linq;
    using SEF = SolidEdge.Framework.Interop;
    using SED = SolidEdge.Draft.Interop;

    public partial class DraftDocument : Document, SED.DraftDocument
    {
        public DraftDocument(Application application, string name) : base(application, name)
        {
            SheetGroupList = new SheetGroups();
            SheetGroupList.List.Add(new SheetGroup("Working"));
            WorkingSheets.Owner = this;
            WorkingSheets.AddSheet("Sheet1");
            ((SheetWindow)Window).ActiveSheet = WorkingSheets.List[0];
        }

        public override string Extension => ".dft";
        public override string ProgId => "SolidEdge.DraftDocument";
        public override SEF.DocumentTypeConstants Type => SEF.DocumentTypeConstants.igDraftDocument;

        protected override Window CreateWindow() => new SheetWindow(this);

        public SheetGroups SheetGroupList { get; }

        public Sheets WorkingSheets => SheetGroupList.List[0].SheetList;

        public SED.SheetGroups SheetGroups => SheetGroupList;

        public SED.Sheets Sheets => WorkingSheets;

        public SED.Sheet ActiveSheet => ((SheetWindow)Window).ActiveSheet;

        /// <summary>Version of the host that saved the file last.</summary>
        public string LastSavedVersion { get; internal set; } = "";

        public SED.Sections Sections => new DraftSections(this);
        /// <summary>
        /// Parts lists and tables are always empty here, whatever the sheets hold, unlike a Solid
        /// Edge draft, whose collections list the parts lists and tables placed on its sheets.
        /// </summary>
        public SED.PartsLists PartsLists { get; } = new EmptyList();
        public SED.Tables Tables { get; } = new EmptyList();
        public int QuicksheetTemplateCount => 0;

        /// <summary>
        /// This method and the three after it do nothing in this stub, so property text, dimension
        /// trackers and retrieved dimensions and annotations are never refreshed or cleared, unlike
        /// Solid Edge, where these calls update what the draft shows.
        /// </summary>
        public void UpdatePropertyTextDisplay()
        {
        }

        public void UpdatePropertyTextCacheAndDisplay()
        {
        }

        public void ClearAllDimensionTrackerEntries()
        {
        }

        public void UpdateRetrievedDimensionsAndAnnotations()
        {
        }

        public void PopulateQuicksheetTemplate(string FileName)
        {
            throw new NotSupportedException("The host stand-in has no drawing views to fill a quicksheet template.");
        }
    }

    /// <summary>The lists the stand-in's drafts keep empty (sections, parts lists, tables).</summary>
    [System.Reflection.DefaultMember("Item")]
    public partial class EmptyList : SED.Sections, SED.PartsLists, SED.Tables
    {
        public int Count => 0;

        public IEnumerator GetEnumerator() => Enumerable.Empty<object>().GetEnumerator();

        public object Item(object Index) => throw new ArgumentOutOfRangeException(nameof(Index), "The list is empty.");

        SED.PartsList SED.PartsLists.Item(object Index) => (SED.PartsList)Item(Index);
    }

    public partial class SheetGroups : SED.SheetGroups
    {
        public List<SheetGroup> List { get; } = new List<SheetGroup>();

        public int Count => List.Count;

        public SED.SheetGroup Item(object Index) => Collection.Get(List, Index, g => g.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SED.SheetGroup this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        IEnumerator<SED.SheetGroup> IEnumerable<SED.SheetGroup>.GetEnumerator() => List.Cast<SED.SheetGroup>().GetEnumerator();
    }

    public partial class SheetGroup : SED.SheetGroup
    {
        internal SheetGroup(string name)
        {
            Name = name;
        }

        public string Name { get; }

        public Sheets SheetList { get; } = new Sheets();

        public SED.Sheets Sheets => SheetList;
    }

    public partial class Sheets : SED.Sheets
    {
        public List<Sheet> List { get; } = new List<Sheet>();

        public int Count => List.Count;

        public SED.Sheet Item(object Index) => Collection.Get(List, Index, s => s.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SED.Sheet this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        IEnumerator<SED.Sheet> IEnumerable<SED.Sheet>.GetEnumerator() => List.Cast<SED.Sheet>().GetEnumerator();

        public SED.Sheet AddSheet(object Name = null, object SheetSectionType = null, object Template = null)
        {
            string name = Name as string;
            if (string.IsNullOrEmpty(name)) name = "Sheet" + (List.Count + 1);
            var sheet = new Sheet { Name = name, Owner = Owner };
            List.Add(sheet);
            return sheet;
        }
    }

    /// <summary>A sheet: name, size, and content lines "line x1 y1 x2 y2", "circle x y r" or "text x y words" (metres).</summary>
    public partial class Sheet : SED.Sheet
    {
        public string Name { get; set; }

        public SED.SheetSetup SheetSetup { get; } = new SheetSetup();

        public List<string> Content { get; } = new List<string>();

        /// <summary>
        /// Does nothing in this stub, so the window's ActiveSheet stays as it was; in Solid Edge,
        /// activating a sheet makes it the sheet the window shows.
        /// </summary>
        public void Activate()
        {
        }

        public override string ToString() => Name;
    }

    public partial class SheetSetup : SED.SheetSetup
    {
        /// <summary>Width in metres (default A3 landscape).</summary>
        public double SheetWidth { get; set; } = 0.42;

        public double SheetHeight { get; set; } = 0.297;
    }

    public partial class BackDrop : SED.BackDrop
    {
        /// <summary>Sheet colour as 0xRRGGBB.</summary>
        public int CustomSheetColor { get; set; } = 0xFFFFFF;
    }

    public partial class SheetWindow : Window, SED.SheetWindow
    {
        public SheetWindow(DraftDocument document) : base(document)
        {
        }

        public SED.Sheet ActiveSheet { get; set; }

        public SED.BackDrop Backdrop { get; } = new BackDrop();

        /// <summary>
        /// The Fit argument is ignored here and the view is fitted the same way for every value,
        /// unlike Solid Edge, where the constant selects the kind of fit.
        /// </summary>
        public void FitEx(SED.SheetFitConstants Fit) => ((View)View).Fit();

        /// <summary>
        /// Draws the active sheet's content into an image file (format by extension: .bmp, .png, .jpg).
        /// The picture is Width × Height pixels times Resolution/2 (Width/Height default to the sheet
        /// size in millimetres); Invert swaps black and white.
        /// </summary>
        public void SaveAsImage(string FileName, object Width = null, object Height = null, object Resolution = null, object ColorDepth = null, object ImageQuality = null, object Invert = null)
        {
            var sheet = (Sheet)ActiveSheet;
            var setup = sheet.SheetSetup;
            double scale = Number(Resolution, 2) / 2;
            int width = Math.Max(1, (int)Math.Round(Number(Width, setup.SheetWidth * 1000) * scale));
            int height = Math.Max(1, (int)Math.Round(Number(Height, setup.SheetHeight * 1000) * scale));
            bool invert = Invert is bool b && b;
            var back = Color.FromArgb(((BackDrop)Backdrop).CustomSheetColor | unchecked((int)0xFF000000));
            var ink = Color.Black;
            if (invert)
            {
                back = Color.FromArgb(255, 255 - back.R, 255 - back.G, 255 - back.B);
                ink = Color.White;
            }
            using (var bitmap = new Bitmap(width, height))
            using (var g = Graphics.FromImage(bitmap))
            using (var pen = new Pen(ink, 1))
            using (var brush = new SolidBrush(ink))
            {
                g.Clear(back);
                double sx = width / setup.SheetWidth, sy = height / setup.SheetHeight;
                PointF P(double x, double y) => new PointF((float)(x * sx), (float)(height - y * sy));
                foreach (var line in sheet.Content)
                {
                    string[] f = line.Split(' ');
                    double N(int i) => double.Parse(f[i], CultureInfo.InvariantCulture);
                    switch (f[0])
                    {
                        case "line":
                            g.DrawLine(pen, P(N(1), N(2)), P(N(3), N(4)));
                            break;
                        case "circle":
                            var c = P(N(1), N(2));
                            float r = (float)(N(3) * sx);
                            g.DrawEllipse(pen, c.X - r, c.Y - r, 2 * r, 2 * r);
                            break;
                        case "text":
                            using (var font = new Font(FontFamily.GenericSansSerif, Math.Max(6f, (float)(0.005 * sy)), GraphicsUnit.Pixel))
                                g.DrawString(string.Join(" ", f.Skip(3)), font, brush, P(N(1), N(2)));
                            break;
                    }
                }
                bitmap.Save(FileName, FormatOf(FileName));
            }
        }

        private static double Number(object value, double fallback)
        {
            return value == null || value is System.Reflection.Missing ? fallback : Convert.ToDouble(value, CultureInfo.InvariantCulture);
        }

        private static ImageFormat FormatOf(string file)
        {
            switch (Path.GetExtension(file).ToLowerInvariant())
            {
                case ".png": return ImageFormat.Png;
                case ".jpg":
                case ".jpeg": return ImageFormat.Jpeg;
                case ".gif": return ImageFormat.Gif;
                case ".tif":
                case ".tiff": return ImageFormat.Tiff;
                default: return ImageFormat.Bmp;
            }
        }
    }
}
