namespace SEholeXML
{
    using System.Globalization;
    using System.Resources;

    /// <summary>
    /// The help text and the export script of the program (Resource1.resx).
    /// </summary>
    internal class Resource1
    {
        private static ResourceManager resourceMan;
        private static CultureInfo resourceCulture;

        internal static ResourceManager ResourceManager
        {
            get
            {
                if (resourceMan == null)
                    resourceMan = new ResourceManager("SEholeXML.Resource1", typeof(Resource1).Assembly);
                return resourceMan;
            }
        }

        internal static CultureInfo Culture
        {
            get { return resourceCulture; }
            set { resourceCulture = value; }
        }

        internal static string HelpString
        {
            get { return ResourceManager.GetString("HelpString", resourceCulture); }
        }

        internal static byte[] ExportThreadTables
        {
            get { return (byte[])ResourceManager.GetObject("ExportThreadTables", resourceCulture); }
        }
    }
}
