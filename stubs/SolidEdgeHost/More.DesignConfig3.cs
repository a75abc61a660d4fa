// Stand-in (CAD host): the members of stubs/SolidEdgeInterop/More.DesignConfig3.cs that the host's
// objects carry — a model has no copied parts, an adjustable part is placed as a plain occurrence,
// and a reference's occurrence path is the occurrence it was made on.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using SEA = SolidEdge.Assembly.Interop;
    using SEP = SolidEdge.Part.Interop;

    public partial class AssemblyDocument
    {
        /// <summary>The stand-in renames a saved document only through SaveAs; setting the name of a saved one throws.</summary>
        string SEA.AssemblyDocument.Name
        {
            get => Name;
            set
            {
                if (!string.IsNullOrEmpty(FullName)) throw new InvalidOperationException("A saved document is renamed by saving it under the new name.");
                Rename(value);
            }
        }
    }

    public partial class Document
    {
        internal void Rename(string newName) => name = newName;
    }

    public partial class Model
    {
        /// <summary>The stand-in copies no parts into a model: always empty.</summary>
        public SEP.CopiedParts CopiedParts { get; } = new NoCopiedParts();
    }

    public class NoCopiedParts : SEP.CopiedParts
    {
        public int Count => 0;
        public IEnumerator GetEnumerator() => new object[0].GetEnumerator();
        public SEP.CopiedPart Item(object index) => throw new ArgumentOutOfRangeException(nameof(index), "The model has no copied parts.");
    }

    public partial class Occurrences
    {
        /// <summary>The stand-in does not adjust parts: the file is placed like any other.</summary>
        public SEA.Occurrence AddAsAdjustablePart(string OccurrenceFileName) => AddByFilename(OccurrenceFileName);
    }

    public partial class Reference
    {
        /// <summary>The stand-in's references are made on an occurrence's entity: the path is that occurrence alone.</summary>
        public void GetOccurrencesInPath(out object OccurrenceOrSubOccurrence, out int NumberOfOccurrences, out int SubOccurrenceIndex, ref Array OccurrencePath)
        {
            OccurrenceOrSubOccurrence = Parent;
            NumberOfOccurrences = Parent == null ? 0 : 1;
            SubOccurrenceIndex = 0;
            OccurrencePath = Parent == null ? new object[0] : new object[] { Parent };
        }
    }
}
