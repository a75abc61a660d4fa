using System;
using System.IO;
using System.Windows.Forms;

namespace DesignConfigAddinTests
{
    /// <summary>
    /// The host stand-in of a test class, the form its edge-bar control sits in and a folder of the
    /// test; all three go when the test ends.
    /// </summary>
    public abstract class RunningHost : IDisposable
    {
        protected readonly SolidEdgeHost.Application app = new SolidEdgeHost.Application();
        protected readonly Form host = new Form { Width = 420, Height = 700, ShowInTaskbar = false };
        protected readonly string dir = Path.Combine(Path.GetTempPath(), "dc-pages-" + Guid.NewGuid().ToString("N"));

        public virtual void Dispose()
        {
            host.Dispose();
            app.Quit();
            Directory.Delete(dir, true);
        }

        protected static T Field<T>(object owner, string name) => PagesSample.Field<T>(owner, name);
    }
}
