// Mono: Marshal.ReleaseComObject and FinalReleaseComObject throw ArgumentException on an object that
// is not a COM object, and the host stand-in's objects are managed ones. The add-in's host helpers and
// actions name Marshal inside this namespace, so their release calls come here: a COM object is
// released as before, any other object is left to the garbage collector.
namespace GardeFen.DesignConfigAddin
{
    internal static class Marshal
    {
        public static int ReleaseComObject(object o) =>
            System.Runtime.InteropServices.Marshal.IsComObject(o) ? System.Runtime.InteropServices.Marshal.ReleaseComObject(o) : 0;

        public static int FinalReleaseComObject(object o) =>
            System.Runtime.InteropServices.Marshal.IsComObject(o) ? System.Runtime.InteropServices.Marshal.FinalReleaseComObject(o) : 0;

        public static System.Type GetTypeFromCLSID(System.Guid clsid) => System.Runtime.InteropServices.Marshal.GetTypeFromCLSID(clsid);
    }
}
