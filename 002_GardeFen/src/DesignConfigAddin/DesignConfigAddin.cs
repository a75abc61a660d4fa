using System;
using System.Runtime.CompilerServices;
using System.Runtime.Remoting.Contexts;
using System.Windows.Forms;
using Newtonsoft.Json;
using GardeFen.AddInBase.Helpers;
using GardeFen.FloatLicenseManager;
using SolidEdge.Part.Interop;
using SolidEdge.PropAuto.Interop;
using SolidEdge.RevisionManager.Interop;

[assembly: AssemblyFileName("RD_SolidEdge_ClassicAddin.dll")]

namespace DesignConfigAddin
{
    /// <summary>
    /// ProjVersion and the assembly's AssemblyFileName are read from metadata; the file name given
    /// must match the built output file.
    /// </summary>
    [ProjVersion("22.5.2.10")]
    public class DesignConfigAddin 
    {
        /// <summary>
        /// Set by the host; may be null until assigned, so callers should check before invoking.
        /// </summary>
        public Func<string, string> LogDebug { get; set; }
        public Func<GardeFen.DesignConfigApi2.DCResult> GetDCWriteResultEventHandler;
    }
}
