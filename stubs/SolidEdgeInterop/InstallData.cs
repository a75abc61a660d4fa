// Stand-in: the CAD host's install-data object (SolidEdge.InstallData.Interop.SEInstallData, ProgId
// "SolidEdge.InstallData") as the tools and add-ins call it; implemented by stubs/SolidEdgeHost.
#pragma warning disable CS1591
namespace SolidEdge.InstallData.Interop
{
    public partial interface SEInstallData
    {
        /// <summary>Folder of the host program (ends with a directory separator).</summary>
        string GetInstalledPath();
        int GetRuntimeLanguageID();
        string GetVersion();
    }
}
