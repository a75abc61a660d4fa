// Stand-in (CAD host): what COM activation and the running-object table do for the host's objects,
// for C# callers (Marshal.GetActiveObject, Type.GetTypeFromProgID, GetTypeFromCLSID do not work on
// Mono). VB callers reach the same through the GetObject module of stubs/RunningObjects.
namespace SolidEdgeHost
{
    using System;
    using System.Linq;
    using System.Reflection;
    using System.Runtime.InteropServices;

    public static partial class Activation
    {
        /// <summary>The error the running-object look-up gives when nothing of that name runs (MK_E_UNAVAILABLE).</summary>
        public const int MK_E_UNAVAILABLE = unchecked((int)0x800401E3);

        /// <summary>Instead of Marshal.GetActiveObject(progId): the running host application; throws COMException when none runs.</summary>
        public static object GetActiveObject(string progId)
        {
            if (string.Equals(progId, "SolidEdge.Application", StringComparison.OrdinalIgnoreCase))
            {
                var running = Application.Running;
                if (running != null) return running;
            }
            throw new COMException("Operation unavailable: no running object \"" + progId + "\".", MK_E_UNAVAILABLE);
        }

        /// <summary>Instead of Type.GetTypeFromProgID: the loaded class with that [ProgId] (or full name), or null.</summary>
        public static Type GetTypeFromProgID(string progId)
        {
            return LoadedTypes().FirstOrDefault(t => string.Equals(t.GetCustomAttribute<ProgIdAttribute>()?.Value, progId, StringComparison.OrdinalIgnoreCase))
                ?? LoadedTypes().FirstOrDefault(t => t.FullName == progId);
        }

        /// <summary>Instead of Activator.CreateInstance(Type.GetTypeFromProgID(progId)).</summary>
        public static object CreateInstance(string progId)
        {
            var type = GetTypeFromProgID(progId) ?? throw new COMException("Cannot create ActiveX component \"" + progId + "\".", unchecked((int)0x800401F3));
            return Activator.CreateInstance(type);
        }

        /// <summary>Instead of Activator.CreateInstance(Marshal.GetTypeFromCLSID(clsid)): the loaded class with that [Guid].</summary>
        public static object CreateInstance(Guid clsid)
        {
            var type = LoadedTypes().FirstOrDefault(t => t.IsClass && t.GetCustomAttribute<GuidAttribute>() != null && t.GUID == clsid)
                ?? throw new COMException("Class not registered: " + clsid.ToString("B") + ".", unchecked((int)0x80040154));
            return Activator.CreateInstance(type);
        }

        private static System.Collections.Generic.IEnumerable<Type> LoadedTypes()
        {
            foreach (var assembly in AppDomain.CurrentDomain.GetAssemblies().Where(a => !a.IsDynamic))
            {
                Type[] types;
                try { types = assembly.GetExportedTypes(); }
                catch (Exception) { continue; }
                foreach (var t in types) if (t.IsClass && !t.IsAbstract) yield return t;
            }
        }
    }
}
