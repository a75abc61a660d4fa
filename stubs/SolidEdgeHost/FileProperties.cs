// Stand-in (CAD host): the file-properties object (ProgId "SolidEdge.FileProperties"; the class id
// is the one the callers create it by): reads and writes the property sets of a saved document
// without the host application.
namespace SolidEdgeHost
{
    using System;
    using System.Runtime.InteropServices;

    [ComVisible(true)]
    [ProgId("SolidEdge.FileProperties")]
    [Guid("AED8FE60-3129-11D1-BC83-0800360E1E02")]
    public partial class FileProperties : PropertySets
    {
        private Document document;
        private bool readOnly;

        public override void Open(string Filename, bool ReadOnly = false)
        {
            document = DocumentFile.Load(null, Filename);
            readOnly = ReadOnly;
            FileName = document.FullName;
            List.Clear();
            List.AddRange(((PropertySets)document.Properties).List);
        }

        public override void Save()
        {
            if (document == null) throw new InvalidOperationException("No file is open.");
            if (readOnly) throw new UnauthorizedAccessException(FileName + " is open read-only.");
            DocumentFile.Write(document, FileName);
        }

        public override void Close()
        {
            document = null;
            FileName = null;
            List.Clear();
        }
    }
}
