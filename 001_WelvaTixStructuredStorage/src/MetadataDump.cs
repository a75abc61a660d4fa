/*
 * Exposes a disposable entry point that records whether the preview should be removed and then
 * runs Dump with the remaining arguments.
 */
using System;
using System.Security;
using Microsoft.Win32.SafeHandles;

namespace WelvaTix.StructuredStorage
{
    public sealed partial class MetadataDump : IDisposable
    {
        bool bRemovePreview = false;

        public MetadataDump()
        {
        }

        public bool DumpEx(string src, string dest, bool includeNotNullGuidStreams, bool removePreview, ref bool movedElements)
        {
            // The flag is stored on the instance before Dump is called and stays set for later
            // calls until DumpEx runs again.
            this.bRemovePreview = removePreview;
            return this.Dump(src, dest, includeNotNullGuidStreams, ref movedElements);
        }

        protected void Dispose(bool disposing)
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

    }
}
