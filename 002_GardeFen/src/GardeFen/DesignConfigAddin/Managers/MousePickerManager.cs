/*
 * Forwards each pick click other than button code 2 to a callback, passing the clicked graphic
 * object; button code 2 ends the command and terminates the picker. Terminate calls the base
 * termination only on its first call, but it invokes the terminate callback on every call,
 * including the one made from MouseClick.
 */
using System;

namespace GardeFen.DesignConfigAddin.Managers
{
    class MousePickerManager : SolidEdgePicker
    {
        private readonly Action<object> _onMouseClick;
        private readonly Action _onTerminate;

        public MousePickerManager(SolidEdge.Framework.Interop.Application application, Action<object> onMouseClick, Action onTerminate) : base(application)
        {
            _onMouseClick = onMouseClick;
            _onTerminate = onTerminate;
        }

        private bool terminateCalled;

        public override void MouseClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch,
            int lKeyPointType, object pGraphicDispatch)
        {
            if (sButton == 2)
            {
                EndCommand();
                Terminate();
            }
            else if (_onMouseClick != null)
                _onMouseClick(pGraphicDispatch);
        }

        public override void Terminate()
        {
            if (!terminateCalled)
                base.Terminate();

            terminateCalled = true;

            if (_onTerminate != null)
                _onTerminate();
        }
    }
}
