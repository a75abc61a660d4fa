using System;
using System.Collections;
using System.Windows.Forms;

namespace GardeFen.Widgets.CSControls.CommandManagement
{
    /// <summary>
    /// Holds the commands of a UI by tag and the executor that links each kind of item to them
    /// (buttons have ButtonCommandExecutor from the start).
    /// </summary>
    public class CommandManager
    {
        private readonly Hashtable commands = new Hashtable();
        private readonly Hashtable executors = new Hashtable();

        /// <param name="bUseStrictTypes">True: an item's executor is looked up by its exact type
        /// only; False: also by its base types.</param>
        public CommandManager(bool bUseStrictTypes)
        {
            UseStrictTypes = bUseStrictTypes;
            RegisterCommandExecutor(typeof(Button), new ButtonCommandExecutor());
        }

        public bool UseStrictTypes { get; }

        public void RegisterCommandExecutor(Type itemType, CommandExecutor executor)
        {
            executors[itemType] = executor;
        }

        public CommandExecutor GetCommandExecutor(object item)
        {
            for (Type t = item.GetType(); t != null; t = UseStrictTypes ? null : t.BaseType)
            {
                if (executors[t] is CommandExecutor executor)
                    return executor;
            }
            return null;
        }

        public Command Add(Command cmd)
        {
            cmd.Manager = this;
            commands[cmd.Tag] = cmd;
            return cmd;
        }

        public Command this[string tag]
        {
            get { return commands[tag] as Command; }
        }
    }
}
