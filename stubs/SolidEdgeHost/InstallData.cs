// Stand-in (CAD host): the install-data object (ProgId "SolidEdge.InstallData"): the host's folder is
// the folder the stand-in runs from (the output folder).
namespace SolidEdgeHost
{
    using System;
    using System.IO;
    using System.Runtime.InteropServices;
    using SEI = SolidEdge.InstallData.Interop;

    [ComVisible(true)]
    [ProgId("SolidEdge.InstallData")]
    public partial class InstallData : SEI.SEInstallData
    {
        public string GetInstalledPath()
        {
            string folder = Application.Running?.InstallFolder ?? AppDomain.CurrentDomain.BaseDirectory;
            return folder.EndsWith(Path.DirectorySeparatorChar.ToString()) ? folder : folder + Path.DirectorySeparatorChar;
        }

        public int GetRuntimeLanguageID()
        {
            object lang = 1033;
            Application.Running?.GetGlobalParameter(SolidEdge.Framework.Interop.ApplicationGlobalConstants.seApplicationGlobalDefaultUserLangID, ref lang);
            return Convert.ToInt32(lang);
        }

        public string GetVersion() => Application.Running?.Version ?? "1.0";
    }
}
