// README example of 001: lists the storages, streams and property sets of a compound file.
// With --make it first writes a small one (a storage with a stream, summary and project sets).
using System;
using System.IO;
using OpenMcdf;
using WelvaTix.StructuredStorage;

/// <summary>
/// With no arguments it prints the usage and exits with 2. Otherwise the last argument is the file,
/// so both "--make FILE" and "FILE" work.
/// </summary>
static class Program
{
    static int Main(string[] args)
    {
        if (args.Length == 0)
        {
            Console.Error.WriteLine("usage: StructuredStorageExample [--make] FILE");
            return 2;
        }
        string file = args[args.Length - 1];
        if (args[0] == "--make")
        {
            // The root is disposed before PropertySets.Open opens the same file, so the new
            // storage and stream are written out first.
            using (RootStorage root = RootStorage.Create(file, OpenMcdf.Version.V3, StorageModeFlags.None))
            {
                using (CfbStream s = root.CreateStorage("AddIns").CreateStream("Notes"))
                {
                    byte[] text = System.Text.Encoding.ASCII.GetBytes("first line\r\nsecond line\r\n");
                    s.Write(text, 0, text.Length);
                }
            }
            // Passing false opens the file read-write, so sets can be added.
            using (PropertySets sets = PropertySets.Open(file, false))
            {
                PropertySet summary = sets.Add(PropertySetIds.SummaryInformation);
                summary.Add("Title", "Bracket");
                summary.Add("Author", "example");
                sets.Add(PropertySetIds.ProjectInformation).Add("Project Name", "Demo");
                sets.Status = DocumentStatus.Preliminary;
            }
        }

        using (RootStorage root = RootStorage.OpenRead(file, StorageModeFlags.None))
        {
            List(root, "");
        }

        WelvaTix.StructuredStorage.Stream stream = new WelvaTix.StructuredStorage.Stream();
        stream.SetQ(256);
        // The && skips StartReading when Open fails, and the size and status print only when both
        // calls return 0.
        if (stream.Open(file, "AddIns/Notes", true) == 0 && stream.StartReading() == 0)
        {
            Console.WriteLine("stream AddIns/Notes: {0} bytes, status {1}", stream.GetSize(), stream.GetStatus());
        }
        // Close runs either way and releases the file. It checks each field for null, so it also
        // works after a failed open.
        stream.Close();

        // The file is reopened read-only to list every set with its properties.
        using (PropertySets sets = PropertySets.Open(file, true))
        {
            foreach (PropertySet set in sets)
            {
                Console.WriteLine("property set {0} {{{1}}}", set.Name, set.FormatIdentifier);
                foreach (Property p in set)
                {
                    Console.WriteLine("  {0,3} {1} = {2}", p.Id, p.Name, p.Value);
                }
            }
            Console.WriteLine("status: {0}", sets.Status);
        }
        return 0;
    }

    static void List(Storage storage, string indent)
    {
        foreach (EntryInfo entry in storage.EnumerateEntries())
        {
            // Property set stream names start with the control character U+0005, which is printed
            // as an escape so the listing stays readable.
            string name = entry.Name.Replace("\u0005", "\\u0005");
            if (entry.Type == EntryType.Storage)
            {
                Console.WriteLine("{0}storage {1}", indent, name);
                // Recurses into each substorage with two more spaces of indent, so the tree prints
                // depth first.
                List(storage.OpenStorage(entry.Name), indent + "  ");
            }
            else
            {
                Console.WriteLine("{0}stream  {1} ({2} bytes)", indent, name, entry.Length);
            }
        }
    }
}
