// Stand-in (CAD host): the host's Save As prompt for a new document saved with alerts on, as the
// SEER structure calculators (012 Shaft, Column) rely on: the answer a user gives by default, the
// document's name in the folder of the open assembly.

namespace SolidEdgeHost
{
    using System.IO;
    using System.Linq;

    public partial class Application
    {
        /// <summary>
        /// The file a new document is saved to when it is saved without a name: its name (Part1.par…)
        /// in the folder of the first saved assembly (else the current folder), numbered on when taken.
        /// </summary>
        public string SaveAsPrompt(Document doc)
        {
            var asm = ((Documents)Documents).Cast<object>().OfType<AssemblyDocument>().FirstOrDefault(a => a.Path != "");
            string folder = asm != null ? asm.Path : Directory.GetCurrentDirectory();
            string ext = doc is AssemblyDocument ? ".asm" : doc is DraftDocument ? ".dft" : doc is SheetMetalDocument ? ".psm" : ".par";
            string file = Path.Combine(folder, doc.Name + ext);
            for (int i = 2; File.Exists(file); i++) file = Path.Combine(folder, doc.Name + "_" + i + ext);
            return file;
        }
    }
}
