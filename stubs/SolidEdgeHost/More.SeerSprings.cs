// Stand-in (CAD host): the file name the host proposes when a new document is saved for the first
// time (its Save As dialog, which the stand-in answers with the proposal): the document's name in
// the folder of the first saved document of the session, or in the working folder; a name already
// taken on disk gets a number.

namespace SolidEdgeHost
{
    using System.IO;
    using System.Linq;

    public abstract partial class Document
    {
        internal string ProposedFileName()
        {
            string folder = ((System.Collections.IEnumerable)application.Documents).Cast<Document>()
                .Select(d => d.Path).FirstOrDefault(p => p.Length > 0) ?? Directory.GetCurrentDirectory();
            string file = System.IO.Path.Combine(folder, Name + Extension);
            for (int n = 2; File.Exists(file); n++) file = System.IO.Path.Combine(folder, Name + "_" + n + Extension);
            return file;
        }
    }
}
