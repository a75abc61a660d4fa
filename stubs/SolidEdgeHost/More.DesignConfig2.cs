// Stand-in (CAD host) for 002_GardeFen's rules engine and host helpers: the members they call beside
// those of More.DesignConfig.cs.
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using SEF = SolidEdge.Framework.Interop;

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
    }

    public partial class Occurrences
    {
        public object Parent => assembly;
    }
}
