/*
 * A dialog that lets the user pick a model source from a tree with four roots, in this order:
 * alternate documents, embedded documents, browsed files and a by-expression entry.
 * ShowModelSelector builds the form, sets the per-root allow flags, fills the tree, restores and
 * saves the window placement, and on OK returns the chosen node's Tag through selectedItem. Tags
 * encode the source: "!" or "#" names for alternates, the item moniker for embedded files, full
 * paths for browsed files, and "BY_EXP" for the expression root. The handlers that add files and
 * show the context menu find the Embedded and Browsed roots by index 1 and 2, so the root order in
 * FillTree must not change.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.ComponentModel;
using System.IO;
using System.Drawing;
using System.Text;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.Forms
{
    public partial class FormModelSelector : Form
    {
        /// <summary>
        /// Used only for its SEApp, which GetFileNames needs to turn the host theme off around the
        /// file dialog.
        /// </summary>
        private MyEdgeBarControl _main;
        private string _fileName;
        /// <summary>
        /// Each allow flag governs one root: when false, that root is greyed, its nodes cannot be
        /// chosen, and for Embedded and Browsed no files can be added.
        /// </summary>
        private bool _altAllowed;
        private bool _embAllowed;
        private bool _brwAllowed;
        private bool _expAllowed;
        /// <summary>
        /// When not empty, it becomes the file dialog's starting folder.
        /// </summary>
        private string _asmBasePath;

        /// <summary>
        /// Receives the full paths the user picked and returns the ones it accepted.
        /// AddEmbeddedResources reports every path missing from the result as oversize.
        /// </summary>
        private Func<IEnumerable<string>, List<string>> _funcAddResources;

        /// <summary>
        /// These are default captions. Translate overwrites them in the constructor, before
        /// FillTree uses them as root node texts.
        /// </summary>
        string lng_AlternateDocs = "Alternate Documents";
        string lng_EmbeddedDocs = "Embedded Documents";
        string lng_BrowsedDocs = "Browsed Documents";
        string lng_ModelByExp = "Model By Expression";

        /// <summary>
        /// Swaps the fixed texts for localized ones. It must run before FillTree, because the root
        /// captions are copied into the nodes when they are created.
        /// </summary>
        private void Translate()
        {
            this.btnOk.Text = CommonStrings.OK;
            this.btnCancel.Text = CommonStrings.Cancel;

            this.Text = LanguageManager.LNG("formModelSelector_text", "Select Model");
            this.lng_AlternateDocs = LanguageManager.LNG("formModelSelector_alternates", "Alternate Documents");
            this.lng_EmbeddedDocs = LanguageManager.LNG("formModelSelector_embedded", "Embedded Documents");
            this.lng_BrowsedDocs = LanguageManager.LNG("formModelSelector_browsed", "Browsed Documents");
            this.lng_ModelByExp = LanguageManager.LNG("formModelSelector_modelByExp", "Model By Expression");

            this.tsiAddFile.Text = CommonStrings.Add;
        }

        public FormModelSelector(MyEdgeBarControl main)
        {
            InitializeComponent();
            Translate();
            // On high-DPI displays the form's fonts are adjusted through UIUtil.ChangeFontSize.
            if (GraphicUtil.IsHighDPI(this))
            {
                UIUtil.ChangeFontSize(this, 1f);
            }
            this.treeView1.NodeMouseDoubleClick += TreeView1_NodeMouseDoubleClick;
            this.treeView1.AfterSelect += TreeView1_AfterSelect;
            this.treeView1.MouseDown += TreeView1_MouseDown;
            this.cmsAdd.Opening += ContextMenuStrip1_Opening;
            this.tsiAddFile.Click += TsiAddFile_Click;
            this.btnOk.Click += BtnOk_Click;
            this.btnCancel.Click += BtnCancel_Click;

            _main = main;
        }

        /// <summary>
        /// Returns the dialog result and sets selectedItem only on OK; on any other result it stays
        /// null. The form is disposed in finally even if FillTree or ShowDialog throws.
        /// </summary>
        public static DialogResult ShowModelSelector(
            MyEdgeBarControl main,
            IWin32Window owner,
            UserSettings settings,
            Func<IEnumerable<string>, List<string>> funcAddResources,
            string fileName,
            bool AltAllowed,
            bool EmbAllowed,
            bool BrwAllowed,
            bool ExpAllowed,
            IEnumerable<string> alternates,
            IEnumerable<string> embeddedResources,
            string currentModel,
            string asmBasePath,
            ref string selectedItem)
        {
            DialogResult result = DialogResult.None;
            FormModelSelector form = null;
            try
            {
                form = new FormModelSelector(main)
                {
                    _fileName = fileName,
                    _altAllowed = AltAllowed,
                    _embAllowed = EmbAllowed,
                    _brwAllowed = BrwAllowed,
                    _expAllowed = ExpAllowed,
                    _funcAddResources = funcAddResources,
                    _asmBasePath = asmBasePath,
                };
                // This runs after the object initializer has set the flags and base path, because
                // FillTree reads the allow flags to grey out roots and to decide what to list.
                form.FillTree(alternates, embeddedResources, currentModel);
                if (settings != null)
                    UIUtil.RestoreSizeAndLocation(
                            form,
                            settings.FormModel_Location,
                            settings.FormModel_Size,
                            settings.FormModel_Max
                        );
                selectedItem = null;
                // Read while the dialog closes: Mono destroys a closed dialog's window, and its tree
                // then no longer has a selected node.
                string selectedOnClose = null;
                form.FormClosed += (s, e) => selectedOnClose = form.GetSelectedValue();
                result = form.ShowDialog(owner);
                // The window placement is written back only on OK; a cancelled dialog leaves the
                // stored location and size unchanged.
                if (settings != null && result == DialogResult.OK)
                    UIUtil.SaveSizeAndLocation(
                            form,
                            ref settings.FormModel_Location,
                            ref settings.FormModel_Size,
                            ref settings.FormModel_Max
                        );
                if (result == DialogResult.OK)
                {
                    selectedItem = selectedOnClose;
                }
            }
            finally
            {
                if (form != null) form.Dispose();
            }
            return result;
        }

        /// <summary>
        /// Returns the selected node's Tag, or null when nothing with a Tag is selected. The
        /// expression root's tag "EXP" is mapped to "BY_EXP", the same value FillTree looks for in
        /// currentModel to preselect that root.
        /// </summary>
        public string GetSelectedValue()
        {
            string selectedValue = null;
            if (this.treeView1.SelectedNode != null && this.treeView1.SelectedNode.Tag != null)
            {
                selectedValue = (string)this.treeView1.SelectedNode.Tag;
                if (selectedValue == "EXP")
                    return "BY_EXP";
            }
            return selectedValue;
        }

        /// <summary>
        /// Builds the four roots and their children, then preselects the node whose Tag equals
        /// currentModel. BeginUpdate/EndUpdate in try/finally keep the tree from redrawing while it
        /// is filled.
        /// </summary>
        private void FillTree(IEnumerable<string> alternates, IEnumerable<string> embeddedResources, string currentModel)
        {
            try
            {
                this.treeView1.BeginUpdate();
                TreeNode currentNode = null;

                // Every root is added, even when it is not allowed, so the fixed indexes 0 to 3
                // that other handlers use stay valid. Image indexes 0 to 3 match the first four
                // image list entries.
                TreeNode alternateDocs = new TreeNode(lng_AlternateDocs, 0, 0) { Tag = "ALT" };
                this.treeView1.Nodes.Add(alternateDocs);

                TreeNode embeddedDocs = new TreeNode(lng_EmbeddedDocs, 1, 1) { Tag = "EMB" };
                this.treeView1.Nodes.Add(embeddedDocs);

                TreeNode browsedDocs = new TreeNode(lng_BrowsedDocs, 2, 2) { Tag = "BRW" };
                this.treeView1.Nodes.Add(browsedDocs);

                TreeNode modelByExp = new TreeNode(lng_ModelByExp, 3, 3) { Tag = "EXP" };
                this.treeView1.Nodes.Add(modelByExp);
                if (_expAllowed)
                {
                    // "BY_EXP" preselects the expression root, but only when expressions are
                    // allowed.
                    if (currentModel != null && currentModel == "BY_EXP")
                        currentNode = modelByExp;
                }
                else
                {
                    modelByExp.ForeColor = Color.Gray;
                }
                // Turns a path into a lowercase extension with no dot, such as "C:\m\Part.PAR" to
                // "par", to match the image list keys "asm", "par" and "psm".
                var getExt = new Func<string, string>(x => 
                { 
                    var ext = Path.GetExtension(x).Replace(".", "");
                    return ext.ToLower();
                }); 

                // Alternates are listed only when the list is non-empty and allowed; otherwise the
                // root is greyed.
                if (alternates != null && alternates.Any() && this._altAllowed)
                {
                    foreach (string assemblyFileName in alternates)
                    {
                        string s = Path.GetFileName(assemblyFileName);
                        var tAlt = alternateDocs.Nodes.Add(s);
                        // A name with '!' is tagged "!" plus the text after the last '!':
                        // "a.asm!Var2" gives "!Var2". Other names get "#", as in "#Base.asm". The
                        // node text keeps the full name, and currentModel is matched against the
                        // tag.
                        if (s.Contains('!'))
                        {
                            string[] toks = s.Split(new char[] { '!' });
                            s = toks[toks.Length - 1];
                            tAlt.Tag = "!" + s;
                        }
                        else
                        {
                            tAlt.Tag = ("#" + s);
                        }
                        tAlt.ImageKey = getExt(assemblyFileName);
                        tAlt.SelectedImageKey = tAlt.ImageKey;
                        if (currentModel != null && currentModel == (string)tAlt.Tag)
                            currentNode = tAlt;
                    }
                    alternateDocs.Expand();
                }
                else
                {
                    alternateDocs.ForeColor = Color.Gray;
                }
                if (embeddedResources != null && embeddedResources.Any() && this._embAllowed)
                {
                    foreach (string assemblyResourceMoniker in embeddedResources)
                    {
                        var tEmb = embeddedDocs.Nodes.Add(assemblyResourceMoniker);
                        var file = new FileResourceItem() { Name = assemblyResourceMoniker };
                        // The tag is the moniker of a FileResourceItem named after the entry, and
                        // currentModel is compared with that moniker.
                        tEmb.Tag = file.FileMoniker();
                        tEmb.ImageKey = getExt(assemblyResourceMoniker);
                        tEmb.SelectedImageKey = tEmb.ImageKey;
                        if (currentModel != null && currentModel == (string)tEmb.Tag)
                            currentNode = tEmb;
                    }
                    embeddedDocs.Expand();
                }
                // Unlike the alternates root, the Embedded root is greyed only when it is
                // disallowed. An empty but allowed root keeps its normal colour, so files can
                // still be added to it.
                if (!_embAllowed)
                {
                    embeddedDocs.ForeColor = Color.Gray;
                }
                // A current model that matched nothing above and does not start with "!", "#" or
                // "{" is treated as a file path. It is shown under Browsed only if the file
                // exists. An invalid path makes FileInfo throw, and the catch ignores it.
                if (currentNode == null && !string.IsNullOrWhiteSpace(currentModel) && this._brwAllowed)
                {
                    if (!currentModel.StartsWith("!") && !currentModel.StartsWith("#") && !currentModel.StartsWith("{"))
                    {
                        try
                        {
                            var browsed = new FileInfo(currentModel);
                            if (browsed.Exists)
                            {
                                var tBrw = browsedDocs.Nodes.Add(currentModel);
                                tBrw.Tag = currentModel;
                                var imgKey = Path.GetExtension(currentModel).Replace(".", "").ToLower();
                                tBrw.ImageKey = imgKey;
                                tBrw.SelectedImageKey = imgKey;
                                currentNode = tBrw;
                                browsedDocs.Expand();
                            }
                        }
                        catch (Exception)
                        {
                            /* IGNORE */
                        }
                    }
                }
                if (!_brwAllowed)
                {
                    browsedDocs.ForeColor = Color.Gray;
                }
                // Ensure that selected tree node is visible
                if (currentNode != null)
                {
                    currentNode.EnsureVisible();
                    // Setting SelectedNode raises AfterSelect, which enables OK if the preselected
                    // node is selectable.
                    this.treeView1.SelectedNode = currentNode;
                }
            }
            finally
            {
                this.treeView1.EndUpdate();
                // Gives the tree focus so the keyboard works on it as soon as the dialog opens.
                this.treeView1.Select();
            }
        }

        /// <summary>
        /// Lets the user pick files to embed and passes their full paths to the callback. Each
        /// accepted file gets a node under root index 1, tagged with its moniker and titled by its
        /// short name; the rest are reported in one warning. Exceptions are swallowed.
        /// </summary>
        private void AddEmbeddedResources()
        {
            try
            {
                if (_funcAddResources == null) return;
                var resources = GetFileNames("Embed SolidEdge File");
                if (resources != null && resources.Any())
                {
                    var resourceMonikers = _funcAddResources(resources.ToList());
                    var oversizeFiles = new List<string>();
                    this.treeView1.SuspendLayout();

                    TreeNode oExternalDocs = this.treeView1.Nodes[1];
                    
                    var getExt = new Func<string, string>(x =>
                    {
                        var ext = Path.GetExtension(x).Replace(".", "");
                        return ext.ToLower();
                    });
                    foreach (var resFileName in resources)
                    {
                        var shortFileName = Path.GetFileName(resFileName);
                        // The check compares full paths, so the callback must return exactly the
                        // path strings it was given for the files it accepted.
                        if (resourceMonikers.Contains(resFileName))
                        {
                            var tExt = oExternalDocs.Nodes.Add(shortFileName);
                            var file = new FileResourceItem() { Name = shortFileName };
                            tExt.Tag = file.FileMoniker();
                            tExt.ImageKey = getExt(resFileName);
                            tExt.SelectedImageKey = tExt.ImageKey;
                        }
                        else
                        {
                            oversizeFiles.Add(shortFileName);
                        }
                    }
                    if (oExternalDocs.Nodes.Count > 0)
                        oExternalDocs.Expand();

                    if (oversizeFiles.Any())
                    {
                        var sb = new StringBuilder();
                        // The limit shown in the warning text is this fixed byte count, formatted
                        // by UIUtil.FormatSize.
                        string szLimit = UIUtil.FormatSize(524288L);
                        foreach (var shortFileName in oversizeFiles)
                        {
                            string msg = string.Format(CommonStrings.FileExceedMaxSize, shortFileName, szLimit);
                            sb.AppendLine(msg);
                        }
                        UIUtil.ShowWarningDialog(this, sb.ToString());
                    }
                }

            }
            catch (Exception)
            {
            }
            finally
            {
                this.treeView1.ResumeLayout();
            }
        }
        /// <summary>
        /// Adds each picked path under root index 2, using the full path as both text and Tag. The
        /// last added node is selected, so OK becomes enabled when browsing is allowed. Picking the
        /// same file twice adds a second node.
        /// </summary>
        private void AddBrowsedFiles()
        {
            try
            {
                var resources = GetFileNames("Add SolidEdge File");

                if (resources != null && resources.Any())
                {
                    this.treeView1.SuspendLayout();

                    TreeNode oExternalDocs = this.treeView1.Nodes[2];

                    foreach (var resFileName in resources)
                    {
                        var tExt = oExternalDocs.Nodes.Add(resFileName);
                        tExt.Tag = resFileName;
                        var imgKey = Path.GetExtension(resFileName).Replace(".", "").ToLower();
                        tExt.ImageKey = imgKey;
                        tExt.SelectedImageKey = imgKey;
                        this.treeView1.SelectedNode = tExt;
                    }
                    oExternalDocs.Expand();
                }

            }
            catch (Exception)
            {
            }
            finally
            {
                this.treeView1.ResumeLayout();
            }
        }
        /// <summary>
        /// Shows a multi-select open dialog and returns the chosen paths, or null if it is
        /// cancelled. The filter lists the extension of _fileName first, then each of asm, par, psm
        /// and pwd that differs from it. For "x.par" that gives par, asm, psm, pwd; for a dft file,
        /// dft followed by all four.
        /// </summary>
        private string[] GetFileNames(string title)
        {
            string[] fileNames = null;

            string ext = PathUtil.GetFileExt(_fileName, true, false);
            var filter = GetExtFilter(ext);
            var allExt = new string[] { "asm", "par", "psm", "pwd" };
            foreach (var extAdd in allExt)
            {
                if (extAdd != ext)
                    filter += "|" + GetExtFilter(extAdd);
            }

            // Disable the host theme while the file dialog is shown.
            using (SolidEdgeUtil.ThemeDisabled(this._main.SEApp))
            {
                this.openFileDialog1.Title = title;
                this.openFileDialog1.Filter = filter;
                this.openFileDialog1.Multiselect = true;
                // Clears the default name "openFileDialog1" so it does not show up in the file
                // name box.
                this.openFileDialog1.FileName = null;
                
                if (!string.IsNullOrEmpty(_asmBasePath))
                {
                    this.openFileDialog1.InitialDirectory = this._asmBasePath;
                }

                DialogResult result = openFileDialog1.ShowDialog(this);

                if (result == DialogResult.OK)
                    fileNames = openFileDialog1.FileNames;
            }

            return fileNames;
        }

        /// <summary>
        /// Builds one filter entry: "par" gives "&lt;ParDocs text&gt; (*.par)|*.par". An extension
        /// that is not listed falls back to the generic Document caption.
        /// </summary>
        private string GetExtFilter(string ext)
        {
            string docDesc = CommonStrings.Document;
            switch (ext)
            {
                case "asm":
                    docDesc = CommonStrings.AsmDocs;
                    break;
                case "par":
                    docDesc = CommonStrings.ParDocs;
                    break;
                case "psm":
                    docDesc = CommonStrings.ShmDocs;
                    break;
                case "pwd":
                    docDesc = CommonStrings.PwdDocs;
                    break;
                case "dft":
                    docDesc = CommonStrings.DftDocs;
                    break;
            }
            return $"{docDesc} (*.{ext})|*.{ext}";
        }

        /// <summary>
        /// A root is selectable only if it is the expression root and expressions are allowed. A
        /// child climbs to its root, and that root's allow flag decides. A node without a Tag, or
        /// null, is never selectable; a root tag not listed here allows its children.
        /// </summary>
        private bool IsNodeSelectable(TreeNode node)
        {
            if (node == null) return false;
            if (node.Tag == null) return false;
            if (node.Level == 0)
            {
                return ((string)node.Tag) == "EXP" && _expAllowed;
            }
            else
            {
                while (node.Parent != null) node = node.Parent;
                string td = ((string)node.Tag);
                switch (td)
                {
                    case "ALT": // Alternate Documents
                        return _altAllowed;
                    case "EMB":
                        return _embAllowed;
                    case "BRW":
                        return _brwAllowed;
                    case "EXP":
                        return _expAllowed;
                    default:
                        return true;
                }
            }
        }
        private void FormModelSelector_HelpButtonClicked(object sender, CancelEventArgs e)
        {
            HelpManager.ShowHelp(this, @"Help\sedc_help.chm", "2027");
        }
        /// <summary>
        /// Setting DialogResult before Close makes ShowDialog return OK. The FormClosed handler in
        /// ShowModelSelector then reads the selection.
        /// </summary>
        private void BtnOk_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.OK;
            this.Close();
        }
        private void BtnCancel_Click(object sender, EventArgs e)
        {
            this.DialogResult = DialogResult.Cancel;
            this.Close();
        }

        #region [TreeView]
        /// <summary>
        /// Double-clicking a selectable node chooses it and closes the dialog. Double-clicking the
        /// Embedded or Browsed root, neither of which is selectable, opens the file picker for that
        /// root instead, so the two branches never both act.
        /// </summary>
        private void TreeView1_NodeMouseDoubleClick(object sender, TreeNodeMouseClickEventArgs e)
        {
            try
            {
                if (IsNodeSelectable(e.Node))
                {
                    this.treeView1.SelectedNode = e.Node;
                    this.DialogResult = DialogResult.OK;
                    this.Close();
                }
                if (e.Node != null)
                {
                    switch((string)e.Node.Tag)
                    {
                        case "BRW":
                            if (!this._brwAllowed) return;
                            this.AddBrowsedFiles();
                            break;
                        case "EMB":
                            if (!this._embAllowed) return;
                            this.AddEmbeddedResources();
                            break;
                        default:
                            break;
                    }
                }
            }
            catch (Exception)
            {
            }
        }

        private void TreeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // OK is enabled only while the selected node passes IsNodeSelectable, so a disabled
            // root or one of its children can never be confirmed.
            this.btnOk.Enabled = IsNodeSelectable(e.Node);
        }

        private void TreeView1_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                // A right-click selects the node under the pointer. The context menu's Opening
                // handler and TsiAddFile_Click work on SelectedNode, and a right-click would not
                // otherwise change it.
                TreeViewHitTestInfo hitTestInfo = this.treeView1.HitTest(e.Location);
                if (hitTestInfo.Node != null)
                {
                    if (e.Button == MouseButtons.Right)
                        this.treeView1.SelectedNode = hitTestInfo.Node;
                }
            }
            catch (Exception)
            {
            }
        }

        private void ContextMenuStrip1_Opening(object sender, CancelEventArgs e)
        {
            try
            {
                // The menu is cancelled by default. It opens only on root index 1 (Embedded) or 2
                // (Browsed), and only when that root is allowed.
                bool cancel = true;
                TreeNode selectedNode = this.treeView1.SelectedNode;
                if (selectedNode != null && selectedNode.Level == 0)
                {
                    switch (selectedNode.Index)
                    {
                        case 1: // Embedded
                            cancel = !_embAllowed;
                            break;
                        case 2: // Browsed
                            cancel = !_brwAllowed;
                            break;
                    }
                }
                e.Cancel = cancel;
            }
            catch (Exception)
            {
            }
        }

        private void TsiAddFile_Click(object sender, EventArgs e)
        {
            try
            {
                TreeNode selectedNode = this.treeView1.SelectedNode;
                if (selectedNode != null && selectedNode.Level == 0)
                {
                    // Uses the same root indexes as FillTree and the Opening handler, which has
                    // already ruled out roots that are not allowed.
                    switch (selectedNode.Index)
                    {
                        case 1: // Embedded
                            AddEmbeddedResources();
                            break;
                        case 2: // Browsed
                            AddBrowsedFiles();
                            break;
                    }
                }
            }
            catch (Exception)
            {
            }
        }
        #endregion
    }
}
