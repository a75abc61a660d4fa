// Stand-in: members of the CAD host's material table that the parts call beside the two that
// 031_SolidEdgeFrameworkInterop/src/MatTable.cs declares; implemented by stubs/SolidEdgeHost.
#pragma warning disable CS1591
namespace SolidEdge.Framework.Interop
{
    public partial interface MatTable
    {
        void SetMaterialsFolderPath(string bstrMtlFolderPath);
        void CreateNewMaterialLibrary(string bstrLibName);
        /// <summary>Reads the XML material file and writes the library file (.mtl) in the host's plain form.</summary>
        void ImportMaterialDataFromFile(string bstrXmlFile, string bstrMtlFile);
        void SetActiveDocument(object pDocument);
        void GetMaterialLibraryList(out object listOfLibraries, out int numLibraries);
        void GetMaterialLibraryFileList(out object listOfLibraryFiles, out int numLibraries);
        void GetMaterialListFromLibrary(string bstrLibName, out int numMaterials, out object listOfMaterials);
        void GetCurrentMaterialName(object pDocument, out string bstrMatName);
        void ApplyMaterial(object pDocument, string bstrMatName);
    }
}
