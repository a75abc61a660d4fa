/*
 * Base for executors that link one kind of control to commands. It keeps a Hashtable from each
 * control instance to its Command, and subclasses map Enable and Check onto that control.
 */
using System.Collections;
using System.Windows.Forms;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.Widgets.CSControls.CommandManagement
{
    public abstract class CommandExecutor
    {
        protected Hashtable hashInstances = new Hashtable();

        public abstract void Enable(object item, bool bEnable);

        public abstract void Check(object item, bool bCheck);

        public virtual void InstanceAdded(object item, Command cmd)
        {
            // Hashtable.Add throws if the same item is registered twice.
            this.hashInstances.Add(item, cmd);
        }

        protected Command GetCommandForInstance(object item)
        {
            // An item that was never registered yields null.
            return this.hashInstances[item] as Command;
        }
    }
}
