namespace VistaStyleFolderBrowser
{
    using System;
    using System.Reflection;
    using System.Windows.Forms;

    /// <summary>
    /// Lets the user pick a folder: starts in InitialDirectory, shows Title, and after Show returned
    /// true FileName is the chosen folder. Also used by 030_SEHolePipeFromINV.
    /// </summary>
    public class FolderSelectDialog
    {
        public string InitialDirectory { get; set; }

        public string Title { get; set; }

        public string FileName { get; private set; } = "";

        /// <summary>Shows the dialog over the window hWndOwner; true when a folder was chosen.</summary>
        public bool Show(IntPtr hWndOwner)
        {
            using (var dialog = new FolderBrowserDialog())
            {
                dialog.Description = Title ?? "";
                dialog.SelectedPath = InitialDirectory ?? "";
                dialog.ShowNewFolderButton = true;
                Control owner = Control.FromHandle(hWndOwner);
                // Mono's picker is a form of its own that ShowDialog does not make the owner's transient window, so a
                // window manager may keep the owner above it; as the owner's owned form it comes up above the owner.
                var picker = typeof(CommonDialog).GetField("form", BindingFlags.NonPublic | BindingFlags.Instance)?.GetValue(dialog) as Form;
                if (picker != null) picker.Owner = owner as Form;
                DialogResult result = owner != null ? dialog.ShowDialog(owner) : dialog.ShowDialog();
                if (result != DialogResult.OK) return false;
                FileName = dialog.SelectedPath;
                return true;
            }
        }
    }
}
