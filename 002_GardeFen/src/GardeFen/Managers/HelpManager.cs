/*
 * Opens a topic in a help file stored beside this assembly, and shows any failure, including a
 * missing file, in the add-in's exception dialog.
 */
using System;
using System.IO;
using System.Reflection;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin;

namespace GardeFen.Managers
{
    public static class HelpManager
    {
        public static void ShowHelp(Control ctrl, string HelpFile, string HelpTopicId)
        {
            try
            {
                // The help file name is resolved against this assembly's own directory, not
                // against the process's working directory.
                var helpRelPath = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                var helpPath = Path.Combine(helpRelPath, HelpFile);
                // A missing file is turned into an exception so the user sees the full path in the
                // same dialog as other failures.
                if (!File.Exists(helpPath))
                    throw new FileNotFoundException("Cannot locate help file: " + helpPath);
                Help.ShowHelp(ctrl, helpPath, HelpNavigator.TopicId, HelpTopicId);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(ctrl, ex);
            }
        }
    }
}
