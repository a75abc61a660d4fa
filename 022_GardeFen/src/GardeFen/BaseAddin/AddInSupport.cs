/*
 * Supporting pieces for an add-in base. A sink controller advises one object on a host's COM
 * connection points and keeps each point with its cookie, so it can unadvise them later.
 * Registration settings are written as an add-in class's COM entry under the classes root. A set
 * of environment category ids identifies the host's environments, and a pair of image lists caches
 * one file-type icon per extension. The pieces share no state; the sink controller logs through
 * the add-in base's static logger.
 */
namespace GardeFen.BaseAddin
{
    using System;
    using System.Collections.Generic;
    using System.Drawing;
    using System.Globalization;
    using System.IO;
    using System.Runtime.InteropServices.ComTypes;
    using System.Windows.Forms;
    using Microsoft.Win32;

    /// <summary>Advises one sink object on host connection points and releases them all together.</summary>
    public class ConnectionPointController
    {
        private readonly object _sink;
        /// <summary>
        /// Each advised point is paired with the cookie Advise returned, since Unadvise needs that
        /// cookie; a point advised twice appears twice.
        /// </summary>
        private readonly List<KeyValuePair<IConnectionPoint, int>> _advised = new List<KeyValuePair<IConnectionPoint, int>>();

        public ConnectionPointController(object sink)
        {
            _sink = sink;
        }

        /// <summary>Advises the sink on the connection point of <typeparamref name="T"/> of a host object.</summary>
        public void AdviseSink<T>(object container) where T : class
        {
            var points = container as IConnectionPointContainer;
            if (points == null)
                throw new ArgumentException("The object has no connection points.", nameof(container));
            // Checked before any lookup, so a sink that cannot receive T's events is refused
            // before anything is advised.
            if (!(_sink is T))
                throw new ArgumentException("The sink does not implement " + typeof(T).Name + ".");
            // The connection point is looked up by the interface id of T, so T has to be the COM
            // event interface type that carries that GUID.
            var iid = typeof(T).GUID;
            IConnectionPoint point;
            points.FindConnectionPoint(ref iid, out point);
            int cookie;
            point.Advise(_sink, out cookie);
            _advised.Add(new KeyValuePair<IConnectionPoint, int>(point, cookie));
        }

        /// <summary>Unadvises the sink from the connection point of <typeparamref name="T"/> of a host object.</summary>
        public void UnadviseSink<T>(object container) where T : class
        {
            var points = container as IConnectionPointContainer;
            if (points == null)
                return;
            var iid = typeof(T).GUID;
            IConnectionPoint point;
            points.FindConnectionPoint(ref iid, out point);
            // FindAll returns a new list, so removing entries from _advised inside the loop is
            // allowed; every cookie recorded for this point is unadvised, including repeats.
            foreach (var advised in _advised.FindAll(a => a.Key == point))
            {
                point.Unadvise(advised.Value);
                _advised.Remove(advised);
            }
        }

        public void UnadviseAllSinks()
        {
            foreach (var advised in _advised)
            {
                // Each unadvise is tried on its own so one failing point does not stop the rest;
                // failures are logged at level 2, which the default debug level of 1 drops.
                try
                {
                    advised.Key.Unadvise(advised.Value);
                }
                catch (Exception ex)
                {
                    SolidEdgeAddIn.LogDebug("UnadviseAllSinks: " + ex.Message, 2);
                }
            }
            // Cleared even when some unadvises failed, so a second call does nothing.
            _advised.Clear();
        }
    }

    /// <summary>What the COM registration of an add-in class writes under HKCR\CLSID\{guid}.</summary>
    public class RegistrationSettings
    {
        /// <summary>Component category of the host's add-ins.</summary>
        public static readonly Guid AddInCategory = new Guid("26B1D2D1-2B03-11d2-B589-080036E8B802");

        public RegistrationSettings(Type type)
        {
            Type = type;
        }

        public Type Type { get; }
        public bool Enabled { get; set; }
        public List<Guid> Environments { get; } = new List<Guid>();
        public Dictionary<CultureInfo, string> Titles { get; } = new Dictionary<CultureInfo, string>();
        public Dictionary<CultureInfo, string> Summaries { get; } = new Dictionary<CultureInfo, string>();

        /// <summary>
        /// The "B" format wraps the GUID in braces, so the key reads CLSID\{…}.
        /// </summary>
        internal static string KeyPath(Type type) => @"CLSID\" + type.GUID.ToString("B");

        internal void Write()
        {
            using (var key = Registry.ClassesRoot.CreateSubKey(KeyPath(Type)))
            {
                // An int value is stored as a DWORD, 1 when Enabled and 0 otherwise.
                key.SetValue("AutoConnect", Enabled ? 1 : 0);
                using (var categories = key.CreateSubKey("Implemented Categories"))
                {
                    // The add-in category is always written, then one key per environment and per
                    // AddInImplementedCategory attribute on the type; CreateSubKey opens a key
                    // that already exists, so a repeated id adds nothing.
                    categories.CreateSubKey(AddInCategory.ToString("B")).Close();
                    foreach (var environment in Environments)
                        categories.CreateSubKey(environment.ToString("B")).Close();
                    foreach (AddInImplementedCategoryAttribute extra in Type.GetCustomAttributes(typeof(AddInImplementedCategoryAttribute), false))
                        categories.CreateSubKey(extra.Value.ToString("B")).Close();
                }
                // Titles go in the default value of a subkey named by the culture's LCID in hex,
                // for example en-US (1033) gives 409; summaries go in a Summary key below it,
                // 409\Summary.
                foreach (var title in Titles)
                    using (var sub = key.CreateSubKey(title.Key.LCID.ToString("X")))
                        sub.SetValue("", title.Value);
                foreach (var summary in Summaries)
                    using (var sub = key.CreateSubKey(Path.Combine(summary.Key.LCID.ToString("X"), "Summary")))
                        sub.SetValue("", summary.Value);
            }
        }

        internal static void Delete(Type type)
        {
            // With throwOnMissingSubKey false, deleting a class that was never registered does
            // nothing instead of throwing.
            Registry.ClassesRoot.DeleteSubKeyTree(KeyPath(type), false);
        }
    }

    public static class SolidEdgeSDK
    {
        /// <summary>Category ids of the host's environments, as the host hands them to OnConnectToEnvironment.</summary>
        public static class EnvironmentCategories
        {
            public static readonly Guid Application = new Guid("26618394-09D6-11d1-BA07-080036230602");
            public static readonly Guid Part = new Guid("26618396-09D6-11D1-BA07-080036230602");
            public static readonly Guid Assembly = new Guid("26618395-09D6-11D1-BA07-080036230602");
            public static readonly Guid Draft = new Guid("08244193-B78D-11d2-9216-00C04F79BE98");
            public static readonly Guid SheetMetal = new Guid("5B2C6E61-3D7A-4B4E-9F0B-6A1C2D3E4F50");
            // The synchronous part and sheet-metal environments: no caller names their ids; these
            // are this framework's own.
            public static readonly Guid DMPart = new Guid("5B2C6E62-3D7A-4B4E-9F0B-6A1C2D3E4F50");
            public static readonly Guid DMSheetMetal = new Guid("5B2C6E63-3D7A-4B4E-9F0B-6A1C2D3E4F50");
        }
    }

    /// <summary>Small and large file-type icons, one entry per file extension.</summary>
    public class SystemIconsImageList : IDisposable
    {
        /// <summary>
        /// Keyed by extension ignoring case, so .PAR and .par share one entry; files without an
        /// extension all share the empty key.
        /// </summary>
        private readonly Dictionary<string, int> _indexes = new Dictionary<string, int>(StringComparer.OrdinalIgnoreCase);

        public SystemIconsImageList()
        {
            SmallIconsImageList = new ImageList { ImageSize = new Size(16, 16), ColorDepth = ColorDepth.Depth32Bit };
            LargeIconsImageList = new ImageList { ImageSize = new Size(32, 32), ColorDepth = ColorDepth.Depth32Bit };
        }

        public ImageList SmallIconsImageList { get; }

        public ImageList LargeIconsImageList { get; }

        /// <summary>The index of the file's icon in both lists, added on first use of its extension.</summary>
        public int GetIconIndex(string fileName)
        {
            // A null file name is treated as empty, which yields the empty extension.
            var extension = Path.GetExtension(fileName ?? "") ?? "";
            int index;
            // The first file seen with an extension fixes that extension's icon; later files reuse
            // the cached index without touching the disk.
            if (_indexes.TryGetValue(extension, out index))
                return index;
            Icon icon = null;
            try
            {
                // A missing file or any extraction error falls back to the generic Windows logo
                // icon.
                if (File.Exists(fileName))
                    icon = Icon.ExtractAssociatedIcon(fileName);
            }
            catch (Exception)
            {
                icon = null;
            }
            icon = icon ?? SystemIcons.WinLogo;
            SmallIconsImageList.Images.Add(new Icon(icon, 16, 16));
            LargeIconsImageList.Images.Add(new Icon(icon, 32, 32));
            // Both lists get exactly one image per new extension, so the index taken from the
            // small list is valid in the large one too.
            index = SmallIconsImageList.Images.Count - 1;
            _indexes[extension] = index;
            return index;
        }

        public void Dispose()
        {
            SmallIconsImageList.Dispose();
            LargeIconsImageList.Dispose();
        }
    }
}
