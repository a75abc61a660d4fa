/*
 * Binds WinForms buttons to Command objects. Each button registered through InstanceAdded runs the
 * Command stored for it when clicked, and Enable sets the button's Enabled property.
 */
using System;
using System.Windows.Forms;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.Widgets.CSControls.CommandManagement
{
    public class ButtonCommandExecutor : CommandExecutor
    {
        public override void InstanceAdded(object item, Command cmd)
        {
            Button button = (Button)item;
            // The handler finds the command by sender, so a button only runs a command once it is
            // registered here.
            button.Click += new EventHandler(this.MenuItem_Activate);
            base.InstanceAdded(item, cmd);
        }

        public override void Enable(object item, bool bEnable)
        {
            Button button = (Button)item;
            button.Enabled = bEnable;
        }

        public override void Check(object item, bool bCheck)
        {
        }

        private void MenuItem_Activate(object sender, EventArgs e)
        {
            try
            {
                Command command = this.GetCommandForInstance(sender);
                command.Execute();
            }
            catch (Exception ex)
            {
                // A missing command or a failing Execute is reported here instead of escaping the
                // Click event.
                VBNetUtility.ErrHandler(ex, "");
            }
        }
    }
}
