/*
 * Guards an operation when SolidEdgeTCE is present by disabling events for the SEECClient add-in
 * and switching offline mode off if it was on. A static counter shared by all instances tracks
 * nesting. The Dispose that brings it to zero re-enables the add-in's events and turns offline
 * mode back on if this instance turned it off.
 */
using System;
using SolidEdge.Framework.Interop;

namespace PartCompare.Application
{
    public class EnableDisablePDMEvent : IDisposable
    {
        public const string SEECClient = "SEECClient";
        public static int nLockCount;
        /// <summary>
        /// Set only by the instance that actually found offline mode on, usually the outermost one.
        /// Nested guards see it already off.
        /// </summary>
        private bool _resetOffLineMode;
        private readonly SolidEdge.Framework.Interop.Application _seInstance;
        public EnableDisablePDMEvent(SolidEdge.Framework.Interop.Application instance)
        {
            _seInstance = instance;
            if (_seInstance != null && _seInstance.SolidEdgeTCE != null)
            {
                _seInstance.DisableEventsForGivenAddIn(SEECClient);
                nLockCount++;
                object offlineMode = null;
                _seInstance.GetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode,
                    ref offlineMode);
                // A non-null value is cast straight to bool.
                if (offlineMode != null && (bool) offlineMode)
                {
                    _seInstance.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode,
                        false);
                    _resetOffLineMode = true;
                }
            }
        }

        ~EnableDisablePDMEvent()
        {
            Dispose(false);
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

        public virtual void Dispose(bool disposing)
        {
            // Finalization skips this, so an undisposed guard leaves events disabled.
            if (disposing && (this._seInstance != null) && (this._seInstance.SolidEdgeTCE != null))
            {
                nLockCount--;
                // If guards are disposed in reverse order, the outermost guard, which holds the
                // offline flag, runs this restore.
                if (nLockCount == 0)
                {
                    _seInstance.EnableEventsForGivenAddIn(SEECClient);
                    if (_resetOffLineMode)
                    {
                        _seInstance.SetGlobalParameter(ApplicationGlobalConstants.seApplicationGlobalOfflineMode,
                            true);
                        _resetOffLineMode = false;
                    }
                }
            }
        }
    }
}
