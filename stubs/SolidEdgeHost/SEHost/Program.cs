// Stand-in for the CAD host program: SEHost [--addin FILE.dll]... [--open FILE] [--command N].
// Add-in files are looked for as given, then beside SEHost.exe (the output folder).
namespace SolidEdgeHost
{
    using System;
    using System.Collections.Generic;
    using System.IO;
    using System.Windows.Forms;

    public static class Program
    {
        [STAThread]
        public static int Main(string[] args)
        {
            var addIns = new List<string>();
            string open = null;
            int? command = null;
            for (int i = 0; i < args.Length; i++)
            {
                string Next() => i + 1 < args.Length ? args[++i] : throw new ArgumentException(args[i] + " needs a value.");
                switch (args[i])
                {
                    case "--addin": addIns.Add(Next()); break;
                    case "--open": open = Next(); break;
                    case "--command": command = int.Parse(Next()); break;
                    default:
                        Console.Error.WriteLine("usage: SEHost [--addin FILE.dll]... [--open FILE] [--command N]");
                        return 2;
                }
            }
            System.Windows.Forms.Application.EnableVisualStyles();
            var app = new Application { Visible = true };
            if (open != null) app.Documents.Open(open);
            else app.Documents.Add("SolidEdge.PartDocument");
            var window = new HostWindow(app);
            foreach (var file in addIns)
            {
                string path = File.Exists(file) ? file : Path.Combine(AppDomain.CurrentDomain.BaseDirectory, file);
                try
                {
                    // Add-ins come only from the files named with --addin. Solid Edge instead
                    // loads the add-ins registered on the machine.
                    window.Watch(((AddIns)app.AddIns).Load(path));
                }
                catch (Exception ex)
                {
                    Console.Error.WriteLine(file + ": " + ex);
                    MessageBox.Show(file + " did not load: " + ex.Message, window.Text);
                }
            }
            if (command != null) window.Shown += (s, e) => window.BeginInvoke(new Action(() => window.Run(command.Value)));
            System.Windows.Forms.Application.Run(window);
            return 0;
        }
    }
}
