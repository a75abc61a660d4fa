// Stand-in (CAD host) members for 002's rules engine beside the others: an occurrence's reference key
// stays what it was when first asked for, so a key the data model holds still finds the occurrence
// after a rename action renamed it (the host's keys do not follow the name); the key is kept in the
// document file with the occurrence.
namespace SolidEdgeHost
{
    public partial class Occurrence
    {
        private string key;

        /// <summary>The text of the reference key: the occurrence's name when the key was first asked for (or read from the file).</summary>
        public string Key
        {
            get => key ?? (key = Name);
            internal set => key = value;
        }
    }
}
