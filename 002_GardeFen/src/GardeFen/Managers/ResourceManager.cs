/*
 * Reads resources embedded in the assembly that holds this class, looked up by manifest name. A
 * resource can be copied to a file on disk or loaded as a bitmap. A name that is not found raises
 * an exception that carries the name.
 */
using System;
using System.Drawing;
using System.IO;
using System.Reflection;

namespace GardeFen.Managers
{
    public static class ResourceManager
    {
        public static void Save(string resourceName, string file)
        {
            WriteResourceToFile(resourceName, file);
        }

        public static void WriteResourceToFile(string resourceName, string fileName)
        {
            using (var resource = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName))
            {
                if (resource == null)
                    throw new Exception("Unknown resource: " + resourceName);

                // FileMode.Create overwrites an existing file of the same name.
                using (var file = new FileStream(fileName, FileMode.Create, FileAccess.Write))
                {
                    resource.CopyTo(file);
                }
            }
        }

        public static string[] GetAllResourceNames()
        {
            return Assembly.GetExecutingAssembly().GetManifestResourceNames();
        }

        public static Bitmap GetResourceBitmap(string resourceName)
        {
            using (var resource = Assembly.GetExecutingAssembly().GetManifestResourceStream(resourceName))
            {
                if (resource == null)
                    throw new Exception("Unknown resource: " + resourceName);

                // The resource is copied into a memory stream that is left open, because a Bitmap
                // needs its source stream for its whole lifetime; the manifest stream is disposed
                // when the using block ends. The position is rewound so decoding starts at the
                // first byte.
                var memory = new MemoryStream();
                resource.CopyTo(memory);
                memory.Position = 0;
                return new Bitmap(memory);
            }
        }
    }
}
