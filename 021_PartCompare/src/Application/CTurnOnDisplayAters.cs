/*
 * Turns the Solid Edge DisplayAlerts setting on for as long as an instance lives. A static counter
 * shared by all instances tracks nesting, and only the Dispose that brings it to zero writes back
 * the value this instance saved.
 */
using System;
using SolidEdge.Framework.Interop;

namespace PartCompare.Application
{
    public class CTurnOnDisplayAters : IDisposable
    {
        private readonly SolidEdge.Framework.Interop.Application _seInstance;
        private readonly bool _bDisplayAlerts;
        /// <summary>
        /// Instances that are finalized instead of disposed never decrement this, so the count
        /// stays above zero and alerts stay on.
        /// </summary>
        public static int nLockCount;
        public CTurnOnDisplayAters(SolidEdge.Framework.Interop.Application instance)
        {
            _seInstance = instance;
            if (_seInstance != null)
            {
                _bDisplayAlerts = _seInstance.DisplayAlerts;
                _seInstance.DisplayAlerts = true;
                nLockCount++;
            }
        }
        ~CTurnOnDisplayAters()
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
            if (disposing && (this._seInstance != null))
            {
                nLockCount--;
                // With nested guards disposed in reverse order, the outermost one does this
                // restore; inner guards captured true because the outer one had already set it.
                if (nLockCount == 0)
                {
                    _seInstance.DisplayAlerts = _bDisplayAlerts;
                }
            }
        }
    }
}
