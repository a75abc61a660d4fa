/*
 * Nested helper types for a Solid Edge add-in. A wrapper exposes a raw window handle as a WinForms
 * IWin32Window. A disposable class switches the application's global skinning setting off for its
 * lifetime and switches it back on when disposed. SolidEdgeContext gets a LockEvents method that
 * forwards to a stored action. The rest are selector, unit and open-mode enums plus a delegate
 * type for filtering assembly occurrences.
 */
using System;
using System.Linq;
using System.Windows.Forms;
using SolidEdge.Framework.Interop;
using System.Reflection;
using System.Numerics;
using Newtonsoft.Json;
using SolidEdge.Assembly.Interop;


namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {

        /// <summary>
        /// Lets a native handle be passed wherever WinForms expects an IWin32Window, such as the
        /// owner argument of a dialog's Show or ShowDialog.
        /// </summary>
        public class WindowWrapper : IWin32Window
        {
            private IntPtr _hwnd;

            /// <summary>
            /// Gets a wrapper for a Win32 window handle.
            /// </summary>
            /// <param name="handle">Window handle to wrap.</param>
            public WindowWrapper(IntPtr handle)
            {
                _hwnd = handle;
            }

            /// <summary>
            /// Gets the Win32 window handle.
            /// </summary>
            public IntPtr Handle
            {
                get { return _hwnd; }
            }

        }
        // Keeps Solid Edge from changing the theme
        public class ThemeDisablerClass : IDisposable
        {
            private const int seApplicationGlobalSkinning = 505;
            private SolidEdge.Framework.Interop.Application _app;
            /// <summary>
            /// Set only when the constructor itself changed the setting from nonzero to 0, so
            /// Dispose restores skinning only if this instance turned it off.
            /// </summary>
            bool ThemeWasEnabled = false;

            /// <summary>
            /// Meant for a using block. A null application leaves _app null, which makes Dispose a
            /// no-op. Any exception while reading or writing the parameter is swallowed and leaves
            /// ThemeWasEnabled false.
            /// </summary>
            public ThemeDisablerClass(SolidEdge.Framework.Interop.Application seApp)
            {
                if (seApp == null)
                    return;

                _app = seApp;

                try
                {
                    int x_EnableSkinning = SolidEdgeUtil.GetGlobalParameter_Integer(_app, (SolidEdge.Framework.Interop.ApplicationGlobalConstants)seApplicationGlobalSkinning);

                    // A value of 0 means skinning is already off, so there is nothing to change or
                    // restore.
                    if (x_EnableSkinning == 0)
                        return;

                    // For example, a read of 1 leads here to a write of 0, and Dispose later
                    // writes 1 back.
                    SolidEdgeUtil.SetGlobalParameter_Integer(_app, (SolidEdge.Framework.Interop.ApplicationGlobalConstants)seApplicationGlobalSkinning, 0);
                    ThemeWasEnabled = true;
                }
                catch
                { }
            }

            #region IDisposable Support
            private bool disposedValue = false;

            protected virtual void Dispose(bool disposing)
            {
                // The disposedValue guard makes a second Dispose call do nothing, so skinning is
                // re-enabled at most once.
                if (!disposedValue)
                {
                    if (disposing)
                    {
                        if (_app != null && ThemeWasEnabled)
                        {
                            // Put it back how we found it... Enable skinning
                            SolidEdgeUtil.SetGlobalParameter_Integer(_app, (SolidEdge.Framework.Interop.ApplicationGlobalConstants)seApplicationGlobalSkinning, 1);
                        }

                        _app = null;
                    }

                    disposedValue = true;
                }
            }

            // This code added to correctly implement the disposable pattern.
            public void Dispose()
            {
                // Do not change this code.  Put cleanup code in Dispose(bool disposing) above.
                Dispose(true);
                GC.SuppressFinalize(this);
            }
            #endregion

        }

        public partial class SolidEdgeContext
        {
            /// <summary>
            /// When no lock action has been assigned, the call does nothing.
            /// </summary>
            public void LockEvents(bool flag)
            {
                if (_lockAction != null)
                {
                    _lockAction(flag);
                }
            }
        }



        public enum E_FeatureSelectorType
        {
            All,
            Suppressed,
            Unsuppressed,
            None
        }

        public enum E_VarSelectorType
        {
            Both,
            DrivenOnly,
            DrivingOnly
        }

        public enum E_UType
        {
            Unknown,
            Length,
            Angle
        }




        public delegate bool OccurrenceFilterDelegate(OccurrenceInfo parent, SolidEdge.Assembly.Interop.Occurrence occ);

        public enum OpenModeEnum
        {
            LocateOnly,
            LoadVisibleIfMissing,
            LoadHiddenIfMissing,
            LoadUnactivatedIfMissing
        };



    }
}
