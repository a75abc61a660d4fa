/*
 * Wraps a Solid Edge user command so the add-in can let the user locate geometry in the graphics
 * window. StartCommand creates the command and takes its mouse, hands this object to the
 * connection point controller as event sink for both, starts the command and then sets locate
 * options for the chosen mode. EndCommand undoes this: it unhooks the sinks, marks the command
 * done and releases both COM objects. It runs on the VBK.VK_ESCAPE key, on Terminate, on Dispose,
 * or when StartCommand fails. MouseClick, Deactivate and Terminate are virtual, so a derived class
 * can react to picks.
 */
using GardeFen.BaseAddin;
using SolidEdge.Framework.Interop;
using System;
using System.Runtime.InteropServices;

namespace GardeFen.DesignConfigAddin
{
    public class SolidEdgePicker:ISEMouseEvents,ISECommandEvents,IDisposable
    {
        /// <summary>
        /// Built with this instance, so this object is what gets advised as sink for the command
        /// and mouse events.
        /// </summary>
        readonly ConnectionPointController connectionPointController;
        /// <summary>
        /// Set by StartCommand and set back to null by EndCommand after release; null means there
        /// is no active command.
        /// </summary>
        private ISECommand cmd;
        private ISEMouseEx3 mouse;

        private readonly SolidEdge.Framework.Interop.Application app=null;
        /// <summary>
        /// The application is not checked here; StartCommand throws on null, and its catch turns
        /// that into an EndCommand call.
        /// </summary>
        public SolidEdgePicker(SolidEdge.Framework.Interop.Application application)
        {            
            app = application;
            connectionPointController = new ConnectionPointController(this);
        }

        /// <summary>
        /// Chooses which locate options and filters StartCommand applies to the mouse.
        /// </summary>
        public enum PickerMode
        {
            models,
            measure_lengths,
            measure_angles
        }
        /// <summary>
        /// Any exception is caught and not rethrown, so a failed start only shows as EndCommand
        /// clearing cmd and mouse.
        /// </summary>
        public void StartCommand(PickerMode mode)
        {          
          
            try
            {
                if(app==null) throw new NullReferenceException("Null application");
                cmd = (ISECommand)app.CreateCommand(Commands.seCmdUser1);
              
                mouse = (ISEMouseEx3)cmd.Mouse;
              
                connectionPointController.AdviseSink<ISECommandEvents>(cmd);
                connectionPointController.AdviseSink<ISEMouseEvents>(mouse);
                // The reaction and mouse options below are set after Start, on the running
                // command.
                cmd.Start();
                switch(mode)
                {
                    // Nothing is added back after ClearLocateFilter, and PathfinderLocate is on,
                    // so picks can also come from the Pathfinder tree, shown with transparency
                    // dynamics.
                    case PickerMode.models:
                        cmd.OnEditOwnerChange = SEReactionConstants.seContinue;
                        cmd.OnEnvironmentChange = SEReactionConstants.seContinue;
                        mouse.EnabledMove = false;
                        mouse.WindowTypes = (int)SEWindowLocateTypeConstants.seWindowLocateTypeOnlyGraphics;
                        mouse.DynamicsMode = (int)SEDynamicsModeConstants.seDynamicsModeTransparency;
                        mouse.LocateMode = (int)SELocateMode.seLocateCursorPosition;
                        mouse.PathfinderLocate = true;
                        mouse.ClearLocateFilter();
                        break;
                    // Allows locating across documents and filters to points, edges, faces, proxy
                    // edges and reference planes.
                    case PickerMode.measure_lengths:
                        cmd.OnEditOwnerChange = SEReactionConstants.seContinue;
                        cmd.OnEnvironmentChange = SEReactionConstants.seContinue;
                        mouse.EnabledMove = false;
                        mouse.InterDocumentLocate = true;
                        mouse.WindowTypes = (int)SEWindowLocateTypeConstants.seWindowLocateTypeOnlyGraphics;
                        mouse.DynamicsMode = (int)SEDynamicsModeConstants.seDynamicsModeColor;
                        mouse.LocateMode = (int)SELocateMode.seLocateCursorPosition;
                        mouse.PathfinderLocate = false;
                        mouse.ClearLocateFilter();
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypePoint);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeEdge);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeFace);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeProxyEdge);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeRefPlane);
                        break;
                    // Same settings as measure_lengths except that points are left out of the
                    // filter.
                    case PickerMode.measure_angles:
                        cmd.OnEditOwnerChange = SEReactionConstants.seContinue;
                        cmd.OnEnvironmentChange = SEReactionConstants.seContinue;
                        mouse.EnabledMove = false;
                        mouse.InterDocumentLocate = true;
                        mouse.WindowTypes = (int)SEWindowLocateTypeConstants.seWindowLocateTypeOnlyGraphics;
                        mouse.DynamicsMode = (int)SEDynamicsModeConstants.seDynamicsModeColor;
                        mouse.LocateMode = (int)SELocateMode.seLocateCursorPosition;
                        mouse.PathfinderLocate = false;
                        mouse.ClearLocateFilter();
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeEdge);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeFace);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeProxyEdge);
                        mouse.AddToLocateFilter((int)SEDataObjectTypes.seDataObjectTypeRefPlane);
                        break;
                }
            }
            catch (Exception )
            {
                this.EndCommand();
            }
        }

        public void EndCommand()
        {

            try
            {
               
                // The controller is readonly and set in the constructor, so this return does not
                // happen for objects built by that constructor.
                if (this.connectionPointController == null)  return;
                // Sinks are removed before Done is set, so no handler of this object runs while
                // the command shuts down.
                if (cmd != null) connectionPointController.UnadviseSink<ISECommandEvents>(cmd);
                if (mouse != null) connectionPointController.UnadviseSink<ISEMouseEvents>(mouse);
                try
                {
                    // Has its own try so that a failure while setting Done does not skip
                    // UnadviseAllSinks.
                    if (cmd != null && !cmd.Done) cmd.Done = true; // forces shutdown
                }
                catch (Exception ) {   }
                
                connectionPointController.UnadviseAllSinks();
               
            }
            catch (Exception) { }
            finally
            {
                // In finally so both COM objects are released even if unadvising throws; nulling
                // them makes a second EndCommand call skip the unadvise and release steps.
                if (cmd != null) { Marshal.FinalReleaseComObject(cmd); cmd = null; }
                if (mouse != null) { Marshal.FinalReleaseComObject(mouse); mouse = null; }
            }
        }
        public void MouseDown(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
        {
        }

        public void MouseUp(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
        {
        }

        public void MouseMove(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
        {
        }

        /// <summary>
        /// Empty here; a derived class can override it to handle a located element.
        /// </summary>
        public virtual void MouseClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
        {
        }

        public void MouseDblClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
        {
        }

        public void MouseDrag(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, short DragState, int lKeyPointType, object pGraphicDispatch)
        {
        }

        public void Activate()
        {
        }

        public virtual void Deactivate()
        {
        }

        /// <summary>
        /// When the command is terminated, EndCommand unhooks and releases this picker's objects.
        /// </summary>
        public virtual void Terminate()
        {
            EndCommand();
        }

        /// <summary>
        /// Always reports that no more idle processing is wanted.
        /// </summary>
        public void Idle(int lCount, out bool pbMore)
        {
            pbMore = false;
        }

        public void KeyDown(ref short KeyCode, short Shift)
        {
            // Only VBK.VK_ESCAPE ends the command; every other key is ignored.
            if(KeyCode==VBK.VK_ESCAPE)
            {
                EndCommand();
            }
        }

        public void KeyPress(ref short KeyAscii)
        {
        }

        public void KeyUp(ref short KeyCode, short Shift)
        {
        }

        /// <summary>
        /// Dispose only calls EndCommand, so disposing after the command has already ended just
        /// repeats that cleanup.
        /// </summary>
        public void Dispose()
        {
            EndCommand(); 
        }
    }
}
