/*
 * Keeps one action's handler, its Enabled and Checked state and the UI items bound to it, and
 * pushes state changes to each item through the CommandExecutor that the owning CommandManager
 * finds for that item's type. A command must be passed to CommandManager.Add, which sets Manager,
 * before AddInstance is called.
 */
using System;
using System.Collections;

namespace GardeFen.Widgets.CSControls.CommandManagement
{
    /// <summary>
    /// An action that UI items (buttons, menu items) run through their CommandExecutor. The
    /// items are registered with AddInstance; Enabled and Checked reach every registered item.
    /// </summary>
    public class Command
    {
        public delegate void ExecuteHandler(Command cmd);

        /// <summary>
        /// May be null; Execute then does nothing.
        /// </summary>
        private readonly ExecuteHandler handler;
        private readonly ArrayList instances = new ArrayList();
        /// <summary>
        /// Starts true, so items added before any change are enabled.
        /// </summary>
        private bool enabled = true;
        private bool isChecked;

        public Command(string strTag, ExecuteHandler handlerExecute)
        {
            Tag = strTag;
            handler = handlerExecute;
        }

        public string Tag { get; }

        internal CommandManager Manager { get; set; }

        public void AddInstance(object item)
        {
            instances.Add(item);
            // With Manager unset or no executor for the item's type this is null, and AddInstance
            // throws ArgumentException.
            CommandExecutor executor = Manager?.GetCommandExecutor(item);
            if (executor == null)
                throw new ArgumentException("No command executor for " + item.GetType().FullName);
            executor.InstanceAdded(item, this);
            // Pushes the current state so that an item added late matches the others.
            executor.Enable(item, enabled);
            executor.Check(item, isChecked);
        }

        public bool Enabled
        {
            get { return enabled; }
            set
            {
                enabled = value;
                foreach (object item in instances)
                    Manager?.GetCommandExecutor(item)?.Enable(item, value);
            }
        }

        public bool Checked
        {
            get { return isChecked; }
            set
            {
                isChecked = value;
                foreach (object item in instances)
                    Manager?.GetCommandExecutor(item)?.Check(item, value);
            }
        }

        public void Execute()
        {
            if (handler != null)
                handler(this);
        }
    }
}
