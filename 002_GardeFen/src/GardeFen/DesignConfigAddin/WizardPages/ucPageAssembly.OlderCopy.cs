/*
 * Wizard page that lets the user choose which components of the open assembly take part in
 * configuration rules, and that manages files embedded as resources in the document. The component
 * tree is built either from the live assembly hierarchy (tree mode) or from the stored models
 * (list mode). Before a build, stored selected models and draft models are tagged "CHECK"; node
 * creation clears the tag on each model it matches, and models still tagged afterwards are handled
 * as orphans. Checking a node writes the selection back into Main.Data through
 * treeView1_AfterCheck, and context-menu quick actions turn model entities into input fields and
 * model actions. OnInit must run before the other page callbacks, because it assigns Main, which
 * nearly every member reads.
 */
using GardeFen.AddinExpress;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.DesignConfigAddin.Models;
using GardeFen.Managers;
using SolidEdge.Framework.Interop;
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Runtime.InteropServices;
using System.Text;
using System.Windows.Forms;
using ADHelper = GardeFen.AddinExpress.DockableWindowHelper;
using SE = SolidEdge.Framework.Interop;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    public partial class ucPageAssembly : UserControl
    {
        /// <summary>
        /// Sets English defaults for the text fields before the controls exist. Translate later
        /// passes each current value to LanguageManager.LNG together with a key, so these strings
        /// are the fallbacks for that lookup.
        /// </summary>
        public ucPageAssembly()
        {
            lng_pageDesc = "Select models involved into configuration modeling rules.";
            lng_selectComponents = "Please pick from assembly window all model components to include, then press 'Esc' to complete";
            lng_delModelConfirm = "Model [{0}] has linked rules. Do you want to delete it?";
            // OpenFileDialog filters alternate description and pattern separated by '|', so the
            // trailing '|' on the first two pieces joins three filter pairs. The third pair
            // matches only a file literally named player.css.
            lng_addRes_filter = "Solid Edge Files (*.asm;*.par;*.psm;*.dft)|*.asm;*.par;*.psm;*.dft|"
                              + "Image files (*.png;*.jpg;*.bmp)|*.png;*.jpg;*.bmp|"
                              + "Custom CSS file (player.css)|player.css";
            lng_addRes_title = "Select a file to embed as resource into SolidEdge document";
            lng_input_exist = "An input field named '{0}' already exist.";

            InitializeComponent();
        }

        /// <summary>
        /// Refreshes every user-visible string from LanguageManager. It runs from OnInit and again
        /// from OnTranslatePage, so labels and tooltips follow a language change without rebuilding
        /// the page.
        /// </summary>
        private void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPageAssembly_desc", lng_pageDesc);
            lng_selectComponents = LanguageManager.LNG("ucPageAssembly_selectComponents", lng_selectComponents);
            lng_delModelConfirm = LanguageManager.LNG("ucPageAssembly_delModelConfirm", lng_delModelConfirm);
            lng_addRes_filter = LanguageManager.LNG("ucPageAssembly_addRes_filter", lng_addRes_filter);
            lng_addRes_title = LanguageManager.LNG("ucPageAssembly_addRes_title", lng_addRes_title);
            lng_input_exist = LanguageManager.LNG("ucPageAssembly_input_exist", lng_input_exist);

            lblEmbedFileRes.Text = LanguageManager.LNG("ucPageAssembly_lblEmbedFileRes", "Embedded File Resources");
            lblTreeHeader.Text = LanguageManager.LNG("ucPageAssembly_lblTreeHeader", "Select Components To Configure");

            toolTip1.SetToolTip(btnResPanel, LanguageManager.LNG("ucPageAssembly_tipShowHideRes", "Show/Hide file resources"));
            toolTip1.SetToolTip(btnReloadAsm, LanguageManager.LNG("ucPageAssembly_tipReload", "Reload"));
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            toolTip1.SetToolTip(btnAddResource, LanguageManager.LNG("ucPageAssembly_tipAddRes", "Add Resource"));

            tsbSelectAll.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbSelectAll", "Select Children");
            tsbUnselectAll.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbUnselectAll", "Unselect Children");
            tsbToggleSel.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbToggleSel", "Toggle Children Selection"); ;
            tsbMousePick.Text = LanguageManager.LNG("ucPageAssembly_tsbMousePick", "Model Picker");
            tsbMousePick.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbMousePickTip", "Pick model from assembly");
            tsbAddSelected.Text = LanguageManager.LNG("ucPageAssembly_tsbAddSelected", "Add Selected");
            tsbAddSelected.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbAddSelectedTip", "Add pathfinder selected models");
            tsbMode.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbModeTip", "Tree Mode / List Mode"); ;

            tsiAddResources.Text = LanguageManager.LNG("ucPageAssembly_tsiAddResources", "Add Resources");
            tsiAddCssAndLogo.Text = LanguageManager.LNG("ucPageAssembly_tsiAddCssAndLogo", "Add CSS Template + Logo");
            tsiAddCssNoLogo.Text = LanguageManager.LNG("ucPageAssembly_tsiAddCssNoLogo", "Add CSS Template");
            tsiAddImageFiles.Text = LanguageManager.LNG("ucPageAssembly_tsiAddImageFiles", "Browse Image Files");
            tsiAddSolidEdgeFiles.Text = LanguageManager.LNG("ucPageAssembly_tsiAddSolidEdgeFiles", "Embed Solid Edge Files");

            tsiLocateFile.Text = LanguageManager.LNG("ucPageAssembly_tsiLocateFile", "Locate File");
            tsiOpenDrawing.Text = LanguageManager.LNG("ucPageAssembly_tsiOpenDrawing", "Open Drawing");
            tsiQuickActions.Text = LanguageManager.LNG("ucPageAssembly_tsiQuickActions", "Quick Actions");

            tsiAddVariable.Text = LanguageManager.LNG("ucPageAssembly_tsiAddVariable", "Add Variables");
            tsiAddProperty.Text = LanguageManager.LNG("ucPageAssembly_tsiAddProperty", "Add Properties");
            tsiAddMaterial.Text = LanguageManager.LNG("ucPageAssembly_tsiAddMaterial", "Add Materials");
            tsiAddFamily.Text = LanguageManager.LNG("ucPageAssembly_tsiAddFamily", "Add Families");
            tsiAddExport.Text = LanguageManager.LNG("ucPageAssembly_tsiAddExport", "Add Exports");
        }

        /// <summary>
        /// First call from the host: it stores the edge bar control as Main, then translates,
        /// themes and wires the controls. Any failure is reported in a dialog rather than thrown,
        /// so the page can still appear partly set up.
        /// </summary>
        public void OnInit(MyEdgeBarControl edgeBarControl)
        {
            try
            {
                this.Main = edgeBarControl;
                Translate();

                panelHeaderTree.BackColor = Const.Header_Background_Color;
                panelHeaderRes.BackColor = Const.Header_Background_Color;
                lblTreeHeader.ForeColor = Const.Header_Foreground_Color;
                lblEmbedFileRes.ForeColor = Const.Header_Foreground_Color;

                // Icons are brightened once here for the dark theme. btnResPanel gets its image
                // reloaded from resources in UpdatePageUI, which is why that method brightens it
                // again on every call.
                if ( Main.Settings.Theme == SE_Theme.Black ) // dark theme, need to adjust icons
                {
                    btnReloadAsm.Image = UIUtil.AdjustBrightness(btnReloadAsm.Image, Const.Icon_Brighten_Factor_DarkTeme);
                    btnHelp.Image = UIUtil.AdjustBrightness(btnHelp.Image, Const.Icon_Brighten_Factor_DarkTeme);
                    btnAddResource.Image = UIUtil.AdjustBrightness(btnAddResource.Image, Const.Icon_Brighten_Factor_DarkTeme);
                    btnResPanel.Image = UIUtil.AdjustBrightness(btnResPanel.Image, Const.Icon_Brighten_Factor_DarkTeme);
                }

                // In high DPI mode the add-resource icon is resized to 24 pixels and tree rows are
                // made 32 pixels tall so that the shared image list fits the rows.
                if ( Main.IsHighDPIMode )
                {
                    btnAddResource.Image = UIUtil.AdjustImageSize(btnAddResource.Image, 24);
                    treeView1.ItemHeight = 32;
                }

                treeView1.ImageList = Main.ImageList;
                toolStripComponents.Renderer = new UIUtil.ToolStripRendererEx2();
                // This KeyDown handler only watches for Escape during mouse picking; Delete
                // handling comes from treeView1_KeyDown, which InitializeComponent wires
                // separately.
                treeView1.KeyDown += TreeView1_KeyDown;
                // Placeholder splitter position; UpdatePageUI, called at the end of OnInit,
                // recomputes the real distance from the container height and the resource panel
                // state.
                splitContainer1.SplitterDistance = 5000;

                UIUtil.FixTreeImageList(treeView1, Main.ImageList, Main.IsHighDPIMode);

                listViewFiles.SmallImageList = Main.SystemImageList.SmallIconsImageList;
                listViewFiles.LargeImageList = Main.SystemImageList.LargeIconsImageList;
                // Dropping files on the list adds them as resources, and dragging list items out
                // writes them to temporary files; both paths are handled by the ListViewFiles_*
                // handlers below.
                listViewFiles.AllowDrop = true;
                listViewFiles.DragDrop += ListViewFiles_DragDrop;
                listViewFiles.DragEnter += ListViewFiles_DragEnter;
                listViewFiles.ItemDrag += ListViewFiles_ItemDrag;
                listViewFiles.ItemMouseHover += ListViewFiles_ItemMouseHover;
                listViewFiles.KeyDown += ListViewFiles_KeyDown;
                // The hover handler stores the hovered resource in listViewFiles.Tag, and this
                // getter reads that Tag to build the image tooltip, so the two must stay paired.
                customizedToolTip1.TooltipImageGetter += CustomizedToolTip1_TooltipImageGetter;

                if ( Main.IsHighDPIMode )
                {
                    toolStripComponents.ImageScalingSize = new Size(24,24);
                }

                // The tree is filled only on the first initialisation with an empty tree; later
                // rebuilds come from OnReloadPage, the reload button or the tree/list mode toggle.
                if ( treeView1.Nodes.Count == 0 )
                {
                    FillAssemblyTree();
                }
                UpdatePageUI();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Entering the page drops any tree selection (which also ends mouse picking and clears the
        /// CAD highlight) and rebuilds the resource list from Main.Data.Resources; the component
        /// tree itself is kept.
        /// </summary>
        public void OnEnterPage(string options)
        {
            ClearTreeSelection();
            FillResourceList();
            UpdatePageUI();
        }

        public void OnLeavePage()
        {
            ClearTreeSelection();
            if ( _picker != null ) _picker.Dispose();
        }

        /// <summary>
        /// Full refresh of both panes. The resource panel is forced open when the document holds
        /// any resources, and UpdatePageUI then applies the new splitter position.
        /// </summary>
        public void OnReloadPage()
        {
            FillAssemblyTree();
            FillResourceList();
            if ( Main.Data.Resources.Count > 0 ) resPanelOpen = true;
            UpdatePageUI();
        }

        /// <summary>
        /// Clearing the page only empties the tree; Main.Data is left untouched.
        /// </summary>
        public void OnClearPage()
        {
            CloseAssemblyTree();
        }

        public void OnLockPage(bool value)
        {
        }

        public void OnTranslatePage()
        {
            Translate();
        }

        public void OnBeforeSave()
        {
        }

        public void OnSearchNext(string text)
        {
            DoSearchNext(text);
        }

        public void OnHelp()
        {
            HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2001");
        }

        public void OnLicenseChange()
        {
        }

        public void OnNotifyPage(string eventName, object eventArg)
        {
        }

        /// <summary>
        /// Capability report read by the host. Saving is reported as unavailable while search,
        /// translate, reload and help are offered, and the page description becomes lng_pageDesc.
        /// </summary>
        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = false;
            info.CanSearch = true;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.PageDesc = lng_pageDesc;
        }

        private void btnLeft_Click(object sender, EventArgs e)
        {
            OnHelp();
        }

        private void BtnReloadAsm_Click(object sender, EventArgs e)
        {
            OnReloadPage();
        }

        /// <summary>
        /// Empties the tree and puts the page into its "no assembly" state: reload disabled,
        /// resource panel collapsed and the CAD highlight removed.
        /// </summary>
        private void CloseAssemblyTree()
        {
            try
            {
                treeView1.BeginUpdate();
                treeView1.Nodes.Clear();
                treeView1.EndUpdate();
                btnReloadAsm.Enabled = false;
                resPanelOpen = false;
                UpdatePageUI();
                Main.ClearHighlight();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// tsbMode.Checked selects tree mode, which shows the full occurrence hierarchy; unchecked
        /// selects list mode, which shows one top-level node per stored model.
        /// </summary>
        private void FillAssemblyTree()
        {
            if ( tsbMode.Checked ) { FillAssemblyTree_TreeMode(); }
            else { FillAssemblyTree_ListMode(); }
        }

        /// <summary>
        /// List mode builds one top-level node per entry in Main.Data.Models, resolving each stored
        /// Refkey to a live assembly, occurrence or sub-occurrence. Models that no longer resolve
        /// are kept as placeholder nodes only if they have rules or are selected; the others are
        /// deleted from the data.
        /// </summary>
        private void FillAssemblyTree_ListMode()
        {
            try
            {
                Main.CursorWait();
                if ( Main.AsmDoc == null )
                {
                    CloseAssemblyTree();
                    return;
                }

                // Refreshes IsSick and IsFileMissing on every stored model before nodes read them;
                // the returned flag is not used here.
                ModelsSanityCheck();
                // Tags selected models and all draft models with "CHECK" so that node creation can
                // clear the tag on the ones it finds; the finally block clears every tag again.
                MarkAllModelsToCheck(true);

                treeView1.BeginUpdate();
                treeView1.Nodes.Clear();

                List<ModelInfo> orphanModels = new List<ModelInfo>();

                // Iterates a copy of the values, and orphans are collected and removed in a second
                // pass, so Main.Data.Models is never changed while it is being walked.
                Main.Data.Models.Values.ToList().ForEach(mdl =>
                {
                    // A model whose key lookup throws is flagged sick instead of aborting the
                    // fill, and occ stays null so it falls into the unresolved branch below.
                    object occ = null;
                    // protect BETA/PREVIEW/RTM model access
                    try { occ = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(Main.KeyContext, mdl.Refkey); }
                    catch ( System.UnauthorizedAccessException) { mdl.IsSick = true; }
                    catch ( Exception ) { mdl.IsSick = true; }

                    OccurrenceInfo occInfo = null;
                    // Resolved and healthy models take their node data from the live object;
                    // resolved but sick models (flagged by ModelsSanityCheck) take it from the
                    // stored ModelInfo.
                    if ( occ != null )
                    {
                        if ( mdl.IsSick ) occInfo = new OccurrenceInfo(mdl);
                        else occInfo = new OccurrenceInfo(occ);
                    }
                    else
                    {
                        // Example: an unselected model without rules whose key no longer resolves
                        // is queued for removal and gets no node; the same model with rules is
                        // kept and shown from its stored data.
                        if ( !DataModelExt.IsModelWithRules(Main.Data, mdl.Refkey) && !mdl.Selected )
                        {
                            orphanModels.Add(mdl);
                            return;
                        }
                        else occInfo = new OccurrenceInfo(mdl);
                    }

                    var childTree = CreateNodeTree(occInfo);
                    // Checked state comes from the stored Selected flag and is set before the node
                    // is added to the tree.
                    childTree.Checked = mdl.Selected;
                    treeView1.Nodes.Add(childTree);
                });

                orphanModels.ForEach(mdl =>
                {
                    Main.Data.Models.Remove(mdl.Refkey);
                });

                // List mode only reconciles drafts; the selected-model orphan pass in
                // CheckOrphanAndSickComponents is used by tree mode.
                CheckOrphanAndSickDrawings();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            finally
            {
                // The finally block also runs on the early return when no assembly is open, so in
                // every path the reload button ends up enabled, the cursor is restored and the
                // CHECK tags are cleared.
                btnReloadAsm.Enabled = true;
                treeView1.EndUpdate();
                treeView1.Refresh();
                Main.CursorNormal();
                MarkAllModelsToCheck(false);
            }
        }

        /// <summary>
        /// List-mode helper for AddSelectedModelByKey: adds a top-level node for a key that
        /// resolves to a live object and returns null otherwise. It leaves the checked state to the
        /// caller, whose check then creates the model through AfterCheck.
        /// </summary>
        private TreeNode AddTreeNode_List(string refKey)
        {
            object occ = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(Main.KeyContext, refKey);
            if ( occ == null ) return null;
            var occInfo = new OccurrenceInfo(occ);
            var childTree = CreateNodeTree(occInfo);
            treeView1.Nodes.Add(childTree);
            return childTree;
        }

        /// <summary>
        /// Runs ModelCheck on every stored model and every draft model without stopping early, so
        /// all flags are refreshed. Returns true when at least one of them is sick or has a missing
        /// file.
        /// </summary>
        private bool ModelsSanityCheck()
        {
            bool isOneSick = false;

            // check each model per its type
            foreach ( var mdl in Main.Data.Models.Values )
            {
                // false means it was sick/missing
                if ( ModelCheck(mdl, Main.AsmPath) == false ) isOneSick = true;
            }

            // check draft models
            foreach ( var dftmdl in Main.Data.DraftModels )
            {
                // false means it was sick/missing
                if ( ModelCheck(dftmdl, Main.AsmPath) == false ) isOneSick = true;
            }

            return isOneSick;
        }

        /// <summary>
        /// Tree mode rebuilds the hierarchy from the live assembly document through
        /// SolidEdgeUtil.CollectOccurrences, then reconciles stored selections that no node
        /// matched.
        /// </summary>
        private void FillAssemblyTree_TreeMode()
        {
            try
            {
                Main.CursorWait();
                if ( Main.AsmDoc == null )
                {
                    CloseAssemblyTree();
                    return;
                }

                ModelsSanityCheck();
                MarkAllModelsToCheck(true);

                // The root node is made in AddTreeNodes without clearing its model's Tag, so the
                // main assembly's CHECK tag is cleared here in advance and it is never treated as
                // an orphan.
                if ( DataModelExt.ModelExist(Main.Data, "$MAINASMKEY$") ) DataModelExt.GetModelByKey(Main.Data, "$MAINASMKEY$").Tag = null;
                OccurrenceInfo childOccurInfoRoot = SolidEdgeUtil.CollectOccurrences(Main.AsmDoc, null);

                treeView1.BeginUpdate();
                treeView1.Nodes.Clear();
                AddTreeNodes(null, childOccurInfoRoot);
                // Only the root is expanded; deeper checked nodes are revealed by EnsureVisible as
                // they are added.
                if ( treeView1.Nodes.Count > 0 ) treeView1.Nodes[0].Expand();
                // Must run after the whole tree exists, because it searches the built nodes by
                // text to re-attach orphaned selections.
                CheckOrphanAndSickComponents();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
            finally
            {
                btnReloadAsm.Enabled = true;
                treeView1.EndUpdate();
                treeView1.Refresh();
                Main.CursorNormal();
                MarkAllModelsToCheck(false);
            }
        }

        /// <summary>
        /// Recursive builder: a null parent means the root, which gets the fixed tag
        /// "$MAINASMKEY$", the assembly icon and the models context menu, and updates the stored
        /// main-assembly model's name, file and type. Every other level is built by CreateNodeTree
        /// and attached under its parent, then the children are visited depth first.
        /// </summary>
        private void AddTreeNodes(TreeNode parentNode, OccurrenceInfo occInfo)
        {
            TreeNode newNode = null;

            if ( parentNode == null )
            {
                string name = occInfo.Name;
                string file = occInfo.FileName;
                newNode = treeView1.Nodes.Add(name);
                newNode.ImageKey = "ASM";
                newNode.Tag = "$MAINASMKEY$";
                newNode.ContextMenuStrip = ctxMenuModels;
                ModelInfo mdl = DataModelExt.GetModelByKey(Main.Data, "$MAINASMKEY$");
                if ( mdl != null )
                {
                    newNode.Checked = mdl.Selected;
                    DataModelExt.SetModelName(mdl, name);
                    DataModelExt.SetModelFile(mdl, file);
                    DataModelExt.SetModelType(mdl, ModelInfo.EModelType.assembly);
                }

                // Drawings found beside the assembly file are hung directly under the root, and
                // the root expands when any of them is checked.
                var dftNodes = CreateDraftNodesIfExist(occInfo);

                foreach ( var dftNode in dftNodes )
                {
                    if ( dftNode != null )
                    {
                        newNode.Nodes.Add(dftNode);
                        if ( dftNode.Checked ) newNode.Expand();
                    }
                }
            }
            else
            {
                newNode = CreateNodeTree(occInfo);
                parentNode.Nodes.Add(newNode);
                // EnsureVisible expands the ancestors of each checked node, so selected components
                // are visible after a rebuild.
                if ( newNode.Checked ) newNode.EnsureVisible();
            }

            if ( occInfo.Children.Any() )
            {
                foreach ( var childOccInfo in occInfo.Children )
                {
                    // recursive call to fill in child nodes
                    AddTreeNodes(newNode, childOccInfo);
                }
            }
        }

        /// <summary>
        /// Builds one component node whose Tag is the occurrence's model key; that key is what
        /// AfterCheck, highlighting and lookups use later. Missing files are painted OrangeRed and
        /// sick occurrences PaleVioletRed, and a matching stored model is refreshed from the live
        /// data and marked as found.
        /// </summary>
        private TreeNode CreateNodeTree(OccurrenceInfo occInfo)
        {
            var node = new TreeNode() { Text = occInfo.Name, Tag = occInfo.ModelKey, };
            if ( occInfo.IsMainAssembly ) node.NodeFont = new Font(this.Font, FontStyle.Bold);

            if ( occInfo.FileMissing )
            {
                node.EnsureVisible();
                node.BackColor = Color.OrangeRed;
                node.ToolTipText = CommonStrings.Missing_File;
                // A node with a blank name falls back to the file name, e.g. "C:\\w\\bracket.par"
                // shows as "bracket.par".
                if ( string.IsNullOrWhiteSpace(node.Text) && occInfo.FileName != null ) node.Text = Path.GetFileName(occInfo.FileName);
                node.ImageKey = "MISSINGFILE";
                node.SelectedImageKey = node.ImageKey;
            }
            else if ( occInfo.IsSick )
            {
                node.EnsureVisible();
                node.BackColor = Color.PaleVioletRed;
                node.ToolTipText = "Sick/suppressed/invisible occurrence";
                if ( string.IsNullOrWhiteSpace(node.Text) && occInfo.FileName != null ) node.Text = Path.GetFileName(occInfo.FileName);
                node.ImageKey = "CHECK";
                node.SelectedImageKey = node.ImageKey;
            }
            else
            {
                node.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(occInfo.ModelType);
                node.SelectedImageKey = node.ImageKey;
            }

            ModelInfo mdl = DataModelExt.GetModelByKey(Main.Data, occInfo.ModelKey);
            if ( mdl != null )
            {
                DataModelExt.SetModelName(mdl, occInfo.Name);
                DataModelExt.SetModelFile(mdl, occInfo.FileName);
                DataModelExt.SetModelType(mdl, occInfo.ModelType);
                DataModelExt.UpdateRelativePath(mdl, Main.AsmPath); // occInfo.FileName can be broken by link to outside model
                // The stored Selected flag drives the check box, so previously chosen components
                // reappear checked after every rebuild.
                if ( mdl.Selected ) node.Checked = true;
                // Clearing the CHECK tag marks this stored model as matched; models still tagged
                // after the build are treated as orphans.
                mdl.Tag = null;
            }

            var dftNodes = CreateDraftNodesIfExist(occInfo);

            foreach ( var dftNode in dftNodes )
            {
                if ( dftNode != null )
                {
                    node.Nodes.Add(dftNode);
                    if ( dftNode.Checked ) node.Expand();
                }
            }

            return node;
        }

        /// <summary>
        /// Looks for drawings next to a model file. Every assembly, part or assembly family gets
        /// its same-name .dft if present; assembly families also get each member's drawing, named
        /// "base!member.dft" or, failing that, "base_member.dft". Any other model type yields an
        /// empty list, even if a same-name drawing exists.
        /// </summary>
        private List<TreeNode> CreateDraftNodesIfExist(OccurrenceInfo occInfo)
        {
            var nodes = new List<TreeNode>();
            var nameDefSupport = new List<string>();
            if ( occInfo == null ) return nodes;

            // The path is stripped of non-printable characters and of any family member suffix
            // before extensions are swapped, so the drawing lookup uses the plain file path.
            string filePath = PathUtil.StripFamilyName(StringExtensions.StripNonPrintableCharacters(occInfo.FileName));

            if ( string.IsNullOrEmpty(filePath) ) return nodes;

            // Example: "C:\\w\\frame.asm" gives "C:\\w\\frame.dft", which is added only if that
            // file exists.
            string fileDft = PathUtil.ChangeExt(filePath, "dft");
            //check if there's a assembly model draft with same name
            if ( File.Exists(fileDft) )
            {
                nameDefSupport.Add(fileDft);
            }

            switch ( occInfo.ModelType )
            {
            case ModelInfo.EModelType.assembly:
            case ModelInfo.EModelType.part:
                break;
            case ModelInfo.EModelType.assembly_fam:
                try
                {
                    // get all members of foa
                    var members = SolidEdgeUtil.GetFOAMembersByFile(filePath);
                    foreach ( var member in members )
                    {
                        // check if there is a draft of foa member : partnumber!member.dft
                        fileDft = PathUtil.ChangeExt(PathUtil.AppendFileBaseSuffix(filePath, $"!{member}"), "dft");
                        if ( File.Exists(fileDft) )
                        {
                            nameDefSupport.Add(fileDft);
                        }
                        else
                        {
                            // check if there is a draft of foa member : partnumber_member.dft
                            fileDft = PathUtil.ChangeExt(PathUtil.AppendFileBaseSuffix(filePath, $"_{member}"), "dft");
                            if ( File.Exists(fileDft) )
                            {
                                nameDefSupport.Add(fileDft);
                            }
                        }
                    }
                }
                catch { }
                break;
            default:
                return nodes;
            }

            foreach ( var dftFile in nameDefSupport )
            {
                var node = CreateDraftNodeTreeByFile(dftFile, occInfo);
                nodes.Add(node);
            }

            return nodes;
        }

        /// <summary>
        /// Draft nodes all share the tag "$DRAFTFILEKEY$", so the file name in Text is their only
        /// identity. The stored draft model is looked up first by file name as an unlinked draft,
        /// then by owner key and name as a linked draft; a match copies its Selected flag and
        /// clears its CHECK tag.
        /// </summary>
        private TreeNode CreateDraftNodeTreeByFile(string DraftFile, OccurrenceInfo occInfo)
        {
            string name = Path.GetFileName(DraftFile);
            var node = new TreeNode() { Text = name, Tag = "$DRAFTFILEKEY$", };
            node.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(ModelInfo.EModelType.drawing);
            node.SelectedImageKey = node.ImageKey;

            ModelInfo mdl = DataModelExt.GetDraftModelByFile(Main.Data, name); // get unlinked draft model
            if ( mdl != null )
            {
                if ( mdl.Selected ) node.Checked = true;
                mdl.Tag = null; // dirty flag
            }
            else
            {
                // find the linked draft model.
                mdl = DataModelExt.GetDraftModelByKey(Main.Data, occInfo.ModelKey, name); // get linked draft model, ModelActions are not empty
                if ( mdl != null )
                {
                    if ( mdl.Selected ) node.Checked = true;
                    mdl.Tag = null; // dirty flag
                }
            }
            return node;
        }

        /// <summary>
        /// Builds a node for a stored draft model that no live drawing file matched; null input or
        /// a non-drawing model returns null.
        /// </summary>
        private TreeNode CreateDraftNode(ModelInfo dftmodel)
        {
            if ( dftmodel == null ) return null;
            if ( dftmodel.Type != ModelInfo.EModelType.drawing ) return null;

            var node = new TreeNode() { Text = dftmodel.Name, Tag = "$DRAFTFILEKEY$", };
            node.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(ModelInfo.EModelType.drawing);
            node.SelectedImageKey = node.ImageKey;
            return node;
        }

        /// <summary>
        /// true tags selected models and all draft models with "CHECK"; false clears the same sets.
        /// The two calls bracket each tree build.
        /// </summary>
        private void MarkAllModelsToCheck(bool check)
        {
            if ( check )
            {
                DataModelExt.SelectedModels(Main.Data).ForEach(mdl => mdl.Tag = "CHECK");
                Main.Data.DraftModels.ForEach(mdl => mdl.Tag = "CHECK");
            }
            else
            {
                DataModelExt.SelectedModels(Main.Data).ForEach(mdl => mdl.Tag = null);
                Main.Data.DraftModels.ForEach(mdl => mdl.Tag = null);
            }
        }

        /// <summary>
        /// Reconciles selected models that the build did not match (still tagged) or that are sick
        /// or missing. One with rules is re-attached to an unchecked node of the same name if
        /// found; the rest are either deleted (no actions, not the main assembly) or shown as a
        /// placeholder under the root when still sick or missing.
        /// </summary>
        private void CheckOrphanAndSickComponents()
        {
            try
            {
                var orphanKeys = DataModelExt.SelectedModels(Main.Data).Where(mdl => !string.IsNullOrEmpty(mdl.Tag) || mdl.IsSick || mdl.IsFileMissing)
                                    .Select(mdl => new Tuple<string, string>(DataModelExt.ExtendedRefKey(mdl), mdl.Name)).ToList();

                IEnumerable<TreeNode> flatTree = null;
                List<string> removed = new List<string>();
                List<string> selected = new List<string>();

                orphanKeys.ForEach(
                    t =>
                    {
                        var mdlKey = t.Item1;
                        var mdlName = t.Item2;

                        if ( DataModelExt.IsModelWithRules(Main.Data, mdlKey) )
                        {
                            // The tree is flattened lazily and only once, and only when some
                            // orphan actually has rules.
                            if ( flatTree == null ) flatTree = UIUtil.FlattenTree(treeView1);
                            // Matching is by displayed name and takes the first node found, so two
                            // components with the same name resolve to the first one.
                            var tn = flatTree.FirstOrDefault(n => n.Text == mdlName);
                            if ( tn != null && !tn.Checked )
                            {
                                // The Tag is set before Checked so that the AfterCheck handler
                                // fired by the check sees the model's extended key.
                                tn.Tag = mdlKey;
                                tn.Checked = true;
                                selected.Add(mdlName);
                                return;
                            }
                        }
                        // Reached for models without rules, and for models with rules when no
                        // unchecked node of that name exists.
                        removed.Add(mdlKey);
                    });

                removed.ForEach(mdlKey =>
                {
                    var mdl = DataModelExt.GetModelByKey(Main.Data, mdlKey);
                    if ( mdl == null ) return;
                    if ( DataModelExt.IsMainAssemblyRefKey(mdl) ) return;
                    // A model with no actions is simply dropped; one with actions is rechecked so
                    // its rules are not lost.
                    if ( mdl.ModelActions.Count == 0 )
                    {
                        DataModelExt.RemoveModel(Main.Data, mdl);
                    }
                    else
                    {
                        ModelCheck(mdl, Main.AsmPath);
                        if ( mdl.IsFileMissing || mdl.IsSick )
                        {
                            var occ = new OccurrenceInfo(mdl);  // sick occurrence shown as missing file
                            // Nodes[0] is the root made by AddTreeNodes, so this path assumes the
                            // tree-mode layout built just before.
                            AddTreeNodes(treeView1.Nodes[0], occ);
                        }
                    }
                });

                CheckOrphanAndSickDrawings();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Draft models still tagged "CHECK" matched no live drawing node. Each one gets a
        /// top-level node, red unless it is the main assembly's drawing and red again when its file
        /// is missing. Those unselected or without actions are removed from Main.Data.DraftModels
        /// after the walk.
        /// </summary>
        private void CheckOrphanAndSickDrawings()
        {
            var DetachedDraftModels = new List<ModelInfo>();
            // The ToList copy keeps the later removal from affecting the walk.
            Main.Data.DraftModels.Where(dm => dm.Tag == "CHECK").ToList().ForEach(dm =>
            {
                if ( !dm.Selected || dm.ModelActions.Count == 0 ) DetachedDraftModels.Add(dm);
                TreeNode dftnode = CreateDraftNode(dm);
                if ( dftnode != null )
                {
                    if ( !DataModelExt.IsMainAssemblyDrawing(dm) ) dftnode.ForeColor = Color.Red; // this is a orphan draft model
                    dftnode.Checked = dm.Selected;
                    dftnode.ToolTipText = "Orphan drawing model with rules";
                    treeView1.Nodes.Add(dftnode);
                    if ( dm.IsFileMissing ) dftnode.ForeColor = Color.Red; // missing dft file
                }
            }
            );
            DetachedDraftModels.ForEach(dm =>
            {
                Main.Data.DraftModels.Remove(dm);
            });
        }

        /// <summary>
        /// Checks the node(s) for a picked or pathfinder-selected key. Tree mode checks every node
        /// whose Tag equals the key; list mode takes the first match or adds a new top-level node.
        /// Each check fires AfterCheck, which creates and selects the model in Main.Data.
        /// </summary>
        private void AddSelectedModelByKey(string refKey)
        {
            try
            {
                if ( tsbMode.Checked )
                {
                    UIUtil.FlattenTree(treeView1.Nodes).Where(x => (string)x.Tag == refKey).ToList().ForEach(
                        y =>
                        {
                            y.Checked = true;
                            treeView1.SelectedNode = y;
                            y.EnsureVisible();
                            treeView1.Focus();
                        }
                    );
                }
                else
                {
                    var node = UIUtil.FlattenTree(treeView1.Nodes).Where(x => (string)x.Tag == refKey).FirstOrDefault();
                    if ( node == null )
                    {
                        node = AddTreeNode_List(refKey);
                    }

                    if ( node != null )
                    {
                        node.Checked = true;
                        treeView1.SelectedNode = node;
                        node.EnsureVisible();
                        treeView1.Focus();
                    }
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Resolves the model's file against the assembly path first. Drawings are judged only on
        /// file presence; other models are marked sick unless their stored key still resolves in
        /// the key context. Example: a part whose file exists but whose key is no longer valid ends
        /// with IsSick true and the method returns false.
        /// </summary>
        private bool ModelCheck(ModelInfo model, string AsmPath)
        {
            DataModelExt.CheckAndResolveFile(model, AsmPath);
            if ( model.Type == ModelInfo.EModelType.drawing )
            {
                return !model.IsFileMissing;
            }
            model.IsSick = true;
            if ( SolidEdgeUtil.IsBase64RefKeyValid(Main.KeyContext, model.Refkey) )
            {
                model.IsSick = false;
            }
            return !model.IsFileMissing && !model.IsSick;
        }

        /// <summary>
        /// Resets tree selection together with its side effects: CAD highlight, mouse picking and
        /// toolbar state.
        /// </summary>
        private void ClearTreeSelection()
        {
            treeView1.SelectedNode = null;
            Main.ClearHighlight();
            EndMousePick();
            UpdatePageUI();
        }

        /// <summary>
        /// Any user selection ends mouse picking. The node's Tag is passed to Main.Highlight as a
        /// key, so this is meant for component nodes.
        /// </summary>
        private void SelectTreeNode(TreeNode tn)
        {
            try
            {
                EndMousePick();
                if ( tn == null )
                {
                    ClearTreeSelection();
                    return;
                }
                treeView1.SelectedNode = tn;
                if ( tn.Tag != null ) Main.Highlight((string)tn.Tag, true);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Reacts only to user-driven selection changes and ignores missing-file and draft nodes,
        /// whose tags are not model keys and cannot be highlighted.
        /// </summary>
        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                // do not allow programmatical call to select
                if ( e.Action == TreeViewAction.Unknown ) return;

                if ( e.Node == null )
                {
                    return;
                }

                if ( e.Node.Tag != null )
                {
                    var tag = (string)e.Node.Tag;
                    if ( tag == "$MISSINGFILEKEY$" )
                    {
                        return;
                    }
                    if ( tag == "$DRAFTFILEKEY$" )
                    {
                        return;
                    }
                }

                SelectTreeNode(e.Node);
                UpdatePageUI();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Clicking blank space or to the right of a label clears the selection. A right-click
        /// selects the node under the mouse first, so the context menu, which works on
        /// SelectedNode, acts on the clicked node.
        /// </summary>
        private void treeView1_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                TreeViewHitTestInfo hitTestInfo = treeView1.HitTest(e.Location);

                // empty tree area, no node found
                if ( hitTestInfo.Node == null || hitTestInfo.Location == TreeViewHitTestLocations.RightOfLabel )
                {
                    ClearTreeSelection();
                    return;
                }

                if ( hitTestInfo.Node != null && hitTestInfo.Node.Tag != null )
                {
                    if ( e.Button == MouseButtons.Right ) SelectTreeNode(hitTestInfo.Node);

                    var tag = (string)hitTestInfo.Node.Tag;
                    if ( tag == "$MISSINGFILEKEY$" )
                    {
                        ClearTreeSelection();
                    }
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Vetoes checking a node tagged "$MISSINGFILEKEY$"; any exception is ignored so a check is
        /// never blocked by an error here.
        /// </summary>
        private void treeView1_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                if ( e.Node == null || e.Node.Tag == null ) return;
                var refKey = (string)e.Node.Tag;
                if ( string.IsNullOrEmpty(refKey) ) return;
                if ( refKey == "$MISSINGFILEKEY$" )
                {
                    e.Cancel = true;
                    return;
                }
            }
            catch ( Exception )
            {
            }
        }

        /// <summary>
        /// Central write-back of check state into Main.Data. Draft nodes become draft models linked
        /// to their parent's model; component nodes get a model created on first check (from the
        /// assembly document or from the occurrence) and then have Selected updated, after which
        /// the wizard steps are refreshed.
        /// </summary>
        private void treeView1_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                if ( e.Node == null || e.Node.Tag == null ) return;
                var refKey = (string)e.Node.Tag;
                if ( string.IsNullOrEmpty(refKey) ) return;
                if ( refKey == "$MISSINGFILEKEY$" ) return;

                if ( refKey == "$DRAFTFILEKEY$" )
                {
                    ModelInfo refmodel = null;
                    if ( e.Node.Parent != null )
                    {
                        var refkey = (string)e.Node.Parent.Tag;
                        refmodel = DataModelExt.GetModelByKey(Main.Data, refkey);
                    }
                    // The draft model is rebuilt from the file name on every toggle, and
                    // AddOrUpdateDraftModel stores it with the new Selected flag.
                    ModelInfo dftmodel = ModelInfoUtil.CreateDraftModelInfoFromFile(Main.AsmPath, refmodel, e.Node.Text);
                    dftmodel.Selected = e.Node.Checked;
                    DataModelExt.AddOrUpdateDraftModel(Main.Data, dftmodel);
                    if ( e.Node.Checked && e.Node.Parent != null )
                    {
                        // Checking a drawing also checks its parent component, which fires this
                        // handler again for the parent and selects it in the data.
                        e.Node.Parent.Checked = true;
                    }
                    return;
                }

                if ( !DataModelExt.ModelExist(Main.Data, refKey) )
                {
                    if ( refKey == "$MAINASMKEY$" )
                    {
                        // The main assembly has no occurrence, so its model comes from the
                        // assembly document itself.
                        var mdl = ModelInfoUtil.CreateModelInfoFromAssembly(refKey, Main.AsmDoc);
                        if ( mdl != null ) DataModelExt.AddOrUpdateModel(Main.Data, mdl);
                    }
                    else
                    {
                        var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, refKey);
                        var mdl = ModelInfoUtil.CreateModelInfoFromOccurrence(refKey, occ);
                        if ( mdl != null ) DataModelExt.AddOrUpdateModel(Main.Data, mdl);
                    }
                }

                DataModelExt.SetModelSelected(Main.Data, refKey, e.Node.Checked);
                Main.UpdateStepsEnabled();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Delete removes a model only in list mode, where each node is a top-level stored model;
        /// in tree mode the key is ignored.
        /// </summary>
        private void treeView1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if ( e.KeyCode == Keys.Delete && !tsbMode.Checked )
                {
                    var tn = treeView1.SelectedNode;
                    if ( tn == null ) return;

                    if ( CanDeleteModelFromTree(tn) )
                    {
                        Main.Data.Models.Remove((string)tn.Tag);
                        treeView1.Nodes.Remove(tn);
                        ClearTreeSelection();
                        Main.UpdateStepsEnabled();
                    }
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Returns true without asking for missing-file placeholders, for nodes with no stored
        /// model and for models without rules; models with rules need the user's Yes.
        /// </summary>
        private bool CanDeleteModelFromTree(TreeNode node)
        {
            if ( node == null ) return false;
            string tag = (string)node.Tag;
            if ( tag == "$MISSINGFILEKEY$" ) return true;

            ModelInfo mdl = null;
            if ( tag == "$DRAFTFILEKEY$" )
            {
                mdl = DataModelExt.GetDraftModelByFile(Main.Data, node.Text);
            }
            else
            {
                mdl = DataModelExt.GetModelByKey(Main.Data, (string)node.Tag);
            }

            if ( mdl == null ) return true;

            var hasRule = DataModelExt.IsModelWithRules(Main.Data, mdl);
            if ( !hasRule ) return true;

            var ret = UIUtil.ShowYesNoConfirmDialog(this, string.Format(lng_delModelConfirm, mdl.Name), CommonStrings.Warning);
            if ( ret == DialogResult.Yes )
            {
                return true;
            }
            return false;
        }

        /// <summary>
        /// Checks every node UIUtil.FlattenTree returns for the selected node's children; each
        /// change fires AfterCheck, so the data is updated node by node.
        /// </summary>
        private void ToolStripButtonSelectAll_Click(object sender, EventArgs e)
        {
            try
            {
                var tn = treeView1.SelectedNode;
                if ( tn == null ) return;

                UIUtil.FlattenTree(tn.Nodes).ToList().ForEach(n => { n.Checked = true; });
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void ToolStripButtonUnselectAll_Click(object sender, EventArgs e)
        {
            try
            {
                var tn = treeView1.SelectedNode;
                if ( tn == null ) return;

                UIUtil.FlattenTree(tn.Nodes).ToList().ForEach(n => { n.Checked = false; });
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void ToolStripButtonToggleSel_Click(object sender, EventArgs e)
        {
            try
            {
                var tn = treeView1.SelectedNode;
                if ( tn == null ) return;

                UIUtil.FlattenTree(tn.Nodes).ToList().ForEach(n => { n.Checked = !n.Checked; });
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Picking is ended first because switching rebuilds the tree and replaces the nodes the
        /// picker would check.
        /// </summary>
        private void toolStripTreeMode_Click(object sender, EventArgs e)
        {
            try
            {
                EndMousePick();
                tsbMode.Checked = !tsbMode.Checked;
                FillAssemblyTree();
                UpdatePageUI();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Adds every model currently selected in the assembly's component browser by routing each
        /// key through AddSelectedModelByKey.
        /// </summary>
        private void toolStripAddSelected_Click(object sender, EventArgs e)
        {
            // here to add all selected components from components browser
            try
            {
                var list = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(Main.AsmDoc);
                foreach ( string k in list )
                {
                    AddSelectedModelByKey(k);
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Ignored while Start/EndMousePick hold _lockEvents. With Ctrl held, the click copies
        /// Main.Data to the clipboard instead of toggling picking.
        /// </summary>
        private void TsbMousePick_Click(object sender, EventArgs e)
        {
            if ( _lockEvents ) return;

            if ( KeyboardUtil.IsCtrlPressed() )
            {
                DataModelExt.CopyToClipboard(Main.Data);
            }
            else
            {
                tsbMousePick.Checked = !tsbMousePick.Checked;
                if ( tsbMousePick.Checked )
                {
                    StartMousePick();
                }
                else
                {
                    EndMousePick();
                }
            }
        }

        /// <summary>
        /// Find-next over tree nodes followed by resource list items, starting from the current
        /// tree selection or, if none, the list selection. Example: matches [A, B, C] with B
        /// selected selects C; with C selected it wraps to A; with a selection that is not a match
        /// it selects A.
        /// </summary>
        public void DoSearchNext(string textSearch)
        {
            if ( string.IsNullOrEmpty(textSearch) ) return;

            // search in tree nodes and then listview's sub items
            var tvsel = treeView1.SelectedNode;
            var lvsel = listViewFiles.SelectedItems.Count == 0 ? null : listViewFiles.SelectedItems[0];
            object startSel = tvsel == null ? lvsel : tvsel; // initial search start

            var tnCol = UIUtil.FindInTree(treeView1, textSearch);
            var lvCol = UIUtil.FindInListView(listViewFiles, textSearch);

            // Capacity covers all tree and list matches plus one.
            var searchItems = new List<object>(tnCol.Count() + lvCol.Count() + 1);
            searchItems.AddRange(tnCol);
            searchItems.AddRange(lvCol);

            // No match at all clears both selections.
            if ( searchItems.Count() == 0 )
            {
                ClearTreeSelection();
                ClearFileSelection();
            }
            else
            {
                var srchCount = searchItems.Count();
                if ( startSel == null ) // first time select
                {
                    SelectItemFound(searchItems[0]);
                }
                else
                {
                    for ( int i = 0; i < srchCount; i++ )
                    {
                        if ( startSel.Equals(searchItems[i]) )
                        {
                            if ( i < srchCount - 1 )
                            {
                                SelectItemFound(searchItems[i + 1]);
                                return;
                            }
                            else
                            {
                                // skip to first if it reaches end
                                SelectItemFound(searchItems[0]);
                                return;
                            }
                        }
                    }
                    // if search is not found, just select first item found.
                    SelectItemFound(searchItems[0]);
                }
            }
        }

        /// <summary>
        /// Clears the selection in the other control first, so only one found item is selected at a
        /// time.
        /// </summary>
        private void SelectItemFound(object item)
        {
            if ( item is TreeNode )
            {
                ClearFileSelection();
                SelectTreeNode((TreeNode)item);
            }
            else if ( item is ListViewItem )
            {
                ClearTreeSelection();
                SelectFileItem((ListViewItem)item);
            }
        }

        public void UpdateResourceList()
        {
            FillResourceList();
        }

        /// <summary>
        /// Rebuilds the list from Main.Data.Resources; each item's Tag holds its FileResourceItem,
        /// which drag, delete, double-click and tooltips all read. The null check on Main covers
        /// calls after PageDispose has cleared it.
        /// </summary>
        private void FillResourceList()
        {
            try
            {
                listViewFiles.BeginUpdate();
                listViewFiles.Items.Clear();

                if ( Main?.Data != null )
                    Main.Data.Resources.ForEach(res =>
                    {
                        var item = listViewFiles.Items.Add(DataModelExt.FileWithSize(res, false));
                        item.ImageIndex = Main.SystemImageList.GetIconIndex(res.Source);
                        item.Tag = res;
                    }
                    );
            }
            finally
            {
                listViewFiles.EndUpdate();
            }
        }

        private void ClearFileSelection()
        {
            listViewFiles.SelectedItems.Clear();
        }

        /// <summary>
        /// Opens the resource panel if collapsed so the selected item is visible, then makes it the
        /// only selected item in its list.
        /// </summary>
        private void SelectFileItem(ListViewItem lvItem)
        {
            if ( lvItem == null )
            {
                ClearFileSelection();
            }
            else
            {
                if ( !resPanelOpen )
                {
                    resPanelOpen = true;
                    UpdatePageUI();
                }
                lvItem.ListView.SelectedItems.Clear();
                lvItem.Selected = true;
            }
        }

        /// <summary>
        /// Removes resources not used by any model; used ones are kept and reported together in one
        /// warning naming the linking model. Processing stops at the first null entry, and errors
        /// go to the debug log rather than a dialog.
        /// </summary>
        private void DeleteResources(IEnumerable<FileResourceItem> resources)
        {
            try
            {
                if ( resources == null || resources.Count() == 0 ) return;
                int resCount = 0;
                var InUseResources = new Dictionary<FileResourceItem, string>();
                foreach ( var res in resources )
                {
                    if ( res == null )
                    {
                        break;
                    }

                    if ( DataModelExt.IsResourceInUse(Main.Data, res, out string linkedModel) )
                    {
                        InUseResources.Add(res, linkedModel);
                    }
                    else
                    {
                        Main.Data.Resources.Remove(res);
                        resCount++;
                    }
                }
                // The list and layout are refreshed only when something was actually removed.
                if ( resCount > 0 )
                {
                    UpdateResourceList();
                    UpdatePageUI();
                }
                if ( InUseResources.Any() )
                {
                    StringBuilder sb = new StringBuilder();
                    foreach ( var key in InUseResources.Keys )
                    {
                        var resDesc = DataModelExt.FileMoniker(key);
                        var linkedModel = InUseResources[key];
                        var info = string.Format(CommonStrings.ResourceIsUsedBy, resDesc, linkedModel);
                        sb.AppendLine(info);
                    }
                    UIUtil.ShowWarningDialog(this, sb.ToString());
                }
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("DeleteResources: ", ex);
            }
        }

        /// <summary>
        /// Embeds each dropped or chosen file up to 512 KiB. Example: a 600,000-byte file exceeds
        /// 524,288 and is listed in the size warning, while a 500,000-byte file is added. Each
        /// folder triggers its own warning, and paths that are neither files nor folders are
        /// skipped silently.
        /// </summary>
        private void AddResources(IEnumerable<string> handles)
        {
            try
            {
                bool added = false;
                var errorSizedFiles = new List<string>();
                foreach ( string fileOrFolder in handles )
                {
                    if ( File.Exists(fileOrFolder) )
                    {
                        FileInfo fInfo = new FileInfo(fileOrFolder);

                        if ( fInfo.Length > 512 * 1024 ) // 0.5 MB limit
                        {
                            errorSizedFiles.Add(fInfo.Name);
                            continue;
                        }
                        DataModelExt.AddResourceFile(Main.Data, fileOrFolder, true);
                        added = true;
                    }
                    else if ( Directory.Exists(fileOrFolder) )
                    {
                        DirectoryInfo dInfo = new DirectoryInfo(fileOrFolder);
                        string err = CommonStrings.Dirs_NotAllowed;
                        UIUtil.ShowWarningDialog(this, err);
                    }
                }
                if ( added )
                {
                    UpdateResourceList();
                    UpdatePageUI();
                }
                if ( errorSizedFiles.Any() )
                {
                    StringBuilder sb = new StringBuilder();
                    // 524288 is the same 512 * 1024 limit used in the size check above.
                    string maxSize = UIUtil.FormatSize(524288);
                    foreach ( var err in errorSizedFiles )
                    {
                        var info = string.Format(CommonStrings.FileExceedMaxSize, err, maxSize);
                        sb.AppendLine(info);
                    }
                    UIUtil.ShowWarningDialog(this, sb.ToString());
                }
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("AddResources: ", ex);
            }
        }

        private void ListViewFiles_DragDrop(object sender, DragEventArgs e)
        {
            try
            {
                // FileDrop data is an array of full paths, which AddResources accepts directly.
                string[] strFileList = (string[])e.Data.GetData(DataFormats.FileDrop, false);
                AddResources(strFileList);
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("ListViewFiles_DragDrop:", ex);
            }
        }

        /// <summary>
        /// Only file drops get the Copy effect; for other data the effect is left unchanged.
        /// </summary>
        private void ListViewFiles_DragEnter(object sender, DragEventArgs e)
        {
            if ( e.Data.GetDataPresent(DataFormats.FileDrop) )
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        /// <summary>
        /// Dragging resources out writes each selected one into the temp folder under its resource
        /// name, then starts a file drag with those paths. DoDragDrop returns only when the drag
        /// ends, so the temporary files are deleted after the drop has been handled.
        /// </summary>
        private void ListViewFiles_ItemDrag(object sender, ItemDragEventArgs e)
        {
            try
            {
                if ( listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0 ) return;

                var selectedResources = new List<FileResourceItem>();
                var tempFiles = new List<string>();
                foreach ( ListViewItem listViewItem in listViewFiles.SelectedItems )
                {
                    FileResourceItem resItem = (FileResourceItem)listViewItem.Tag;
                    if ( resItem != null )
                    {
                        // save resource binary to disk as file
                        byte[] resBytes = DataModelExt.GetFileResourceBytes(Main.Data, resItem.Name);
                        // A resource with no stored bytes ends the handler without starting a
                        // drag.
                        if ( resBytes == null || resBytes.Length == 0 ) return;

                        string tmpFile = Path.Combine(Path.GetTempPath(), resItem.Name);
                        File.WriteAllBytes(tmpFile, resBytes);
                        tempFiles.Add(tmpFile);
                    }
                }

                try
                {
                    DragDropEffects dde1 = listViewFiles.DoDragDrop(
                        new DataObject(DataFormats.FileDrop, tempFiles.ToArray()),
                        DragDropEffects.Copy
                        );
                }
                finally
                {
                    tempFiles.ForEach(tf => { File.Delete(tf); });
                }
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("ListViewFiles_ItemDrag:", ex);
            }
        }

        /// <summary>
        /// Stores the hovered item's resource on the list itself, because the customized tooltip's
        /// image getter reads it from the control's Tag.
        /// </summary>
        private void ListViewFiles_ItemMouseHover(object sender, ListViewItemMouseHoverEventArgs e)
        {
            try
            {
                ListViewItem lvItem = e.Item;
                if ( lvItem == null ) return;
                FileResourceItem res = (FileResourceItem)lvItem.Tag;

                // this is for setting tooltip below
                listViewFiles.Tag = lvItem.Tag;
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("ListViewFiles_ItemMouseHover:", ex);
            }
        }

        private void ListViewFiles_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if ( listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0 ) return;

                if ( e.KeyCode == Keys.Cancel || e.KeyCode == Keys.Delete )
                {
                    var selectedResources = new List<FileResourceItem>();
                    foreach ( ListViewItem listViewItem in listViewFiles.SelectedItems )
                    {
                        FileResourceItem resItem = (FileResourceItem)listViewItem.Tag;
                        if ( resItem != null ) selectedResources.Add(resItem);
                    }
                    DeleteResources(selectedResources);
                }
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("ListViewFiles_KeyPress:", ex);
            }
        }

        /// <summary>
        /// Builds the image tooltip for the resource last stored by the hover handler; nothing is
        /// shown when no resource has been hovered.
        /// </summary>
        private void CustomizedToolTip1_TooltipImageGetter(object sender, TooltipImageEventArgs e)
        {
            try
            {
                var control = e.Control;
                var res = (FileResourceItem)control.Tag;

                if ( res == null ) return;

                e.Image = DataModelExt.GetFileResourceImage(Main.Data, res.Name);
                e.Tooltip = DataModelExt.FileWithSize(res, true);
            }
            catch ( Exception ex )
            {
                SystemUtil.Debug("CustomizedToolTip1_TooltipImageGetter:", ex);
            }
        }

        /// <summary>
        /// Text and office resources are written to a temp file and opened for editing; when that
        /// reports success, the edited file is embedded again through AddResources, so the 512 KiB
        /// limit applies. Other types are opened read-only as a preview and not re-imported.
        /// </summary>
        private void listViewFiles_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            try
            {
                if ( listViewFiles.SelectedItems.Count == 0 ) return;

                ListViewItem lvItem = listViewFiles.SelectedItems[0];
                FileResourceItem res = (FileResourceItem)lvItem.Tag;
                if ( res == null ) return;

                string filePath;
                bool succ;
                // The cases are listed lowercase without a dot, which is the form FileExtension is
                // compared in here.
                switch ( res.FileExtension() )
                {
                case "css":
                case "txt":
                case "doc":
                case "docx":
                case "xls":
                case "xlsx":
                    filePath = DataModelExt.SaveAsTempFile(res, false, true);
                    succ = SystemUtil.EditWithDefaultApplication(filePath);
                    if ( !succ ) return;
                    break;
                default:
                    var previewFile = DataModelExt.SaveAsTempFile(res, true, true);
                    SystemUtil.OpenWithDefaultApplication(previewFile);
                    return;
                }

                AddResources(new string[] { filePath });
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// The menu opens only when no resource is selected. The CSS template items are enabled
        /// only when no "player.css" resource exists yet and the license is not basic tier 0, so a
        /// document holds at most one player.css added this way.
        /// </summary>
        private void ctxMenuResources_Opening(object sender, CancelEventArgs e)
        {
            if ( listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0 )
            {
                var css_file = DataModelExt.FindResourceFile(Main.Data, "player.css");
                tsiAddCssNoLogo.Enabled = (css_file == null) && !Main.IsBasicTier0License();
                tsiAddCssAndLogo.Enabled = (css_file == null) && !Main.IsBasicTier0License();
            }
            else e.Cancel = true;
        }

        /// <summary>
        /// Reuses one dialog with multi-select; FileName is reset so an earlier choice is not
        /// preselected.
        /// </summary>
        private void BtnAddResource_Click(object sender, EventArgs e)
        {
            try
            {
                openFileDialog1.Filter = lng_addRes_filter;
                openFileDialog1.Title = lng_addRes_title;
                openFileDialog1.AutoUpgradeEnabled = true;
                openFileDialog1.CheckFileExists = true;
                openFileDialog1.DereferenceLinks = true;
                openFileDialog1.Multiselect = true;
                openFileDialog1.FileName = null;
                var ret = openFileDialog1.ShowDialog();
                if ( ret == DialogResult.OK )
                {
                    AddResources(openFileDialog1.FileNames);
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Toggles the resource pane between open and collapsed; UpdatePageUI moves the splitter.
        /// </summary>
        private void ButtonResPanel_Click(object sender, EventArgs e)
        {
            resPanelOpen = !resPanelOpen;
            UpdatePageUI(); 
        }

        private void tsiAddSolidEdgeFiles_Click(object sender, EventArgs e)
        {
            BtnAddResource_Click(sender, e);
        }

        /// <summary>
        /// Shows a picker of the image resources already embedded. The callback passed to the
        /// dialog embeds new files chosen inside it, silently skipping those over 512 KiB or that
        /// fail, so the list is refreshed whatever the dialog result. On OK the chosen image's list
        /// item is selected.
        /// </summary>
        private void tsiAddImageFiles_Click(object sender, EventArgs e)
        {
            try
            {
                FileResourceItem oldRes = null;
                var oldSrc = oldRes?.Source;

                var imagePickList = new List<ImageBoxItem>();
                ImageBoxItem selImage = null;

                Main.Data.Resources.ForEach(res =>
                {

                    if ( !DataModelExt.IsImageResource(res) ) return;

                    var item = new ImageBoxItem() { text = DataModelExt.FileWithSize(res, false), image = DataModelExt.GetFileResourceImage(res), tooltip = DataModelExt.FileWithSize(res, true), tag = res };

                    if ( oldRes != null )
                    {
                        if ( oldRes.Name == res.Name ) selImage = item;
                    }

                    imagePickList.Add(item);
                }
                );

                // Called by FormSelectImage with the paths to add; it returns the resources it
                // created.
                Func<IEnumerable<string>, List<FileResourceItem>> valFunc = resToAdd =>
                {
                    var retList = new List<FileResourceItem>();
                    if ( resToAdd != null )
                    {
                        foreach ( string f in resToAdd )
                        {
                            try
                            {
                                FileInfo fInfo = new FileInfo(f);
                                if ( fInfo.Exists && fInfo.Length <= 512 * 1024 )
                                {
                                    FileResourceItem res = DataModelExt.AddResourceFile(Main.Data, f, true);
                                    retList.Add(res);
                                }
                            }
                            catch ( Exception ) { }
                        }
                    }
                    return retList;
                };

                var val = FormSelectImage.ShowSelectImageDialog(this, valFunc, LanguageManager.LNG("formSelectImage_text", "Select Image"), new Font(FontFamily.GenericSerif, 8f), null, imagePickList, ref selImage);
                UpdateResourceList();
                UpdatePageUI();
                if ( val != DialogResult.OK ) return;
                if ( selImage == null ) return;
                FileResourceItem newRes = (FileResourceItem)selImage.tag;
                var items = UIUtil.FindInListView(listViewFiles, newRes.Name);
                if ( items.Length > 0 )
                {
                    items[0].Selected = true;
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Embeds the player.css found in the Web folder beside the running add-in assembly
        /// unchanged. If the template is absent nothing is added, but the list is still refreshed.
        /// </summary>
        private void tsiAddCssNoLogo_Click(object sender, EventArgs e)
        {
            try
            {
                // plain css web template
                string assypath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                string webdir = Path.Combine(assypath, "Web");
                string cssTemplate = Path.Combine(webdir, "player.css");
                string webPlayerLogo = Path.Combine(webdir, "player.png");
                if ( File.Exists(cssTemplate) )
                {
                    // add css resource into document
                    DataModelExt.AddResourceFile(Main.Data, cssTemplate, false);
                }

                UpdateResourceList();
                UpdatePageUI();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Embeds a modified copy of the Web folder's player.css in which "display: none;" becomes
        /// "display: normal;", plus player.png when present. The copy is written to the temp folder
        /// under the same name, so the embedded resource keeps the name player.css checked by the
        /// resources menu, and it is deleted once AddResourceFile returns.
        /// </summary>
        private void tsiAddCssAndLogo_Click(object sender, EventArgs e)
        {
            try
            {
                // web player css/logo
                string assypath = Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().Location);
                string webdir = Path.Combine(assypath, "Web");
                string cssTemplate = Path.Combine(webdir, "player.css");
                string webPlayerLogo = Path.Combine(webdir, "player.png");
                if ( File.Exists(cssTemplate) )
                {
                    // create a temp css with 'display:normal;' instead of 'display:none;'
                    string tempCssPath = Path.Combine(Path.GetTempPath(), "player.css");
                    string strCss = File.ReadAllText(cssTemplate);
                    strCss = strCss.Replace("display: none;", "display: normal;");
                    File.WriteAllText(tempCssPath, strCss);

                    // add css resource into document
                    DataModelExt.AddResourceFile(Main.Data, tempCssPath, false);

                    File.Delete(tempCssPath);
                }
                if ( File.Exists(webPlayerLogo) )
                {
                    DataModelExt.AddResourceFile(Main.Data, webPlayerLogo, false);
                }
                UpdateResourceList();
                UpdatePageUI();
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Syncs toolbar and splitter with the current state; it does nothing while disposing,
        /// before OnInit, after PageDispose or while the edge bar page unloads. Example with a
        /// 488-pixel container: open puts the splitter at 188; closed at normal DPI with a 4-pixel
        /// splitter puts it at 454, leaving only the resource header visible and the splitter
        /// fixed.
        /// </summary>
        private void UpdatePageUI()
        {
            if ( !(!Disposing && Main != null) || Main.EdgeBarPageUnloading ) return;

            try
            {
                tsbSelectAll.Enabled = false;
                tsbUnselectAll.Enabled = false;
                tsbToggleSel.Enabled = false;
                var tn = treeView1.SelectedNode;
                // The child selection buttons only make sense for a selected node that has
                // children.
                if ( tn != null && tn.Nodes.Count > 0 )
                {
                    tsbSelectAll.Enabled = true;
                    tsbUnselectAll.Enabled = true;
                    tsbToggleSel.Enabled = true;
                }

                if ( resPanelOpen )
                {
                    btnResPanel.Image = Properties.Resources.ArrowDown_16;
                    splitContainer1.SplitterDistance = Math.Max(splitContainer1.Height - 300, 0);
                    splitContainer1.IsSplitterFixed = false;
                }
                else
                {
                    int dist = Main.IsHighDPIMode ? 40 : 30;
                    btnResPanel.Image = Properties.Resources.ArrowUp_16;
                    splitContainer1.SplitterDistance = Math.Max(splitContainer1.Height - splitContainer1.SplitterWidth - dist, 0);
                    splitContainer1.IsSplitterFixed = true;
                }

                if ( Main.Settings.Theme == SE_Theme.Black ) // dark theme, need to adjust icons
                {
                    btnResPanel.Image = UIUtil.AdjustBrightness(btnResPanel.Image, Const.Icon_Brighten_Factor_DarkTeme);
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main.Window, ex);
            }
        }

        /// <summary>
        /// Shows an error in place of the tree header; the next Translate restores the normal
        /// header text.
        /// </summary>
        public void SetUIErrorMsg(string errMsg)
        {
            lblTreeHeader.Text = errMsg;
        }

        private partial class MyMousePicker : SolidEdgePicker
        {
            /// <summary>
            /// Thin Solid Edge picker that forwards events to the page: MouseClick hands over only
            /// the picked graphic object, and Terminate calls the base and then the termination
            /// callback.
            /// </summary>
            public MyMousePicker(SE.Application app, Action<object> onMouseClick, Action onTerminate) : base(app)
            {
                _onMouseClick = onMouseClick;
                _onTerminate = onTerminate;
            }

            /// <summary>
            /// Button, modifier keys, coordinates and window are ignored; only the picked graphic
            /// object is passed on.
            /// </summary>
            public override void MouseClick(short sButton, short sShift,
                                            double dX, double dY, double dZ,
                                            object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
            {
                if ( _onMouseClick != null ) _onMouseClick(pGraphicDispatch);
            }

            /// <summary>
            /// The base picker terminates first, then the page is told so it can reset its picking
            /// state.
            /// </summary>
            public override void Terminate()
            {
                base.Terminate();
                if ( _onTerminate != null ) _onTerminate();
            }
        }

        /// <summary>
        /// Turns a picked graphic object into a base64 reference key and checks the matching node;
        /// objects without a key are ignored.
        /// </summary>
        private void OnMouseClick(object obj)
        {
            try
            {
                if ( obj == null ) return;
                string refKey = SolidEdgeUtil.GetBase64RefKeyFromItem(obj);
                if ( refKey != null )
                {
                    AddSelectedModelByKey(refKey);
                }
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Starts model picking in the Solid Edge window: any previous picker is disposed, a new
        /// one runs in model mode, and the status bar and cursor show that picking is active.
        /// _lockEvents is held during setup, and a failure is swallowed while the lock is still
        /// released.
        /// </summary>
        private void StartMousePick()
        {
            _lockEvents = true;
            try
            {
                // Runs when the picker terminates, for example when the user presses Esc in the
                // assembly window, so the button, cursor and status bar are reset.
                Action cancel = () => { EndMousePick(); };
                if ( _picker != null ) _picker.Dispose();
                _picker = new MyMousePicker(Main?.SEApp, this.OnMouseClick, cancel);
                _picker.StartCommand(SolidEdgePicker.PickerMode.models);
                tsbMousePick.Checked = true;
                Main.SEApp.StatusBar = lng_selectComponents;
                Main.Cursor = Cursors.Cross;
            }
            catch ( Exception ) { }
            finally { _lockEvents = false; }
        }

        /// <summary>
        /// Always unchecks the toolbar button, even with no picker; with a picker it is disposed
        /// and the status bar and cursor restored. The finally block nulls _picker in every path.
        /// </summary>
        private void EndMousePick()
        {
            _lockEvents = true;
            try
            {
                tsbMousePick.Checked = false;
                if ( _picker == null ) return;
                _picker.Dispose();
                Main.SEApp.StatusBar = lng_pageDesc;
                Main.Cursor = Cursors.Default;
            }
            catch ( Exception ) { }
            finally
            {
                _picker = null;
                _lockEvents = false;
            }
        }

        /// <summary>
        /// Lets Escape end picking when focus is in the tree rather than the CAD window.
        /// </summary>
        private void TreeView1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if ( _lockEvents || _picker == null ) return;

                if ( e.KeyCode == Keys.Escape )
                {
                    EndMousePick();
                }
            }
            catch ( Exception ) { }
        }

        /// <summary>
        /// Returns the stored model for the selected node, or a new ModelInfo built from the live
        /// occurrence that is not added to Main.Data. Draft nodes are looked up by a "DFT|" key,
        /// e.g. node "frame.dft" gives "DFT|frame.dft".
        /// </summary>
        private ModelInfo GetModelFromSelectedNode()
        {
            var node = treeView1.SelectedNode;
            var refKey = (string)node?.Tag;
            if ( refKey == "$DRAFTFILEKEY$" )
            {
                refKey = "DFT|" + node.Text;
            }

            var mdl = DataModelExt.GetModelByKey(Main.Data, refKey);
            if ( mdl == null )
            {
                var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, refKey);
                mdl = ModelInfoUtil.CreateModelInfoFromOccurrence(refKey, occ);
            }
            return mdl;
        }

        /// <summary>
        /// Checking the node fires AfterCheck, so the model is created and selected in Main.Data
        /// before a quick action adds rules to it.
        /// </summary>
        private void CheckSelectedNode()
        {
            var node = treeView1.SelectedNode;
            if ( node == null ) return;
            node.Checked = true;
        }

        private void ucPageAssembly_EnabledChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Opens the file's folder with the file selected. The main assembly uses AsmPath plus
        /// AsmFile; drawings use the stored draft model's file or resolve the name against the
        /// assembly folder; other nodes use the model's file with any family member suffix
        /// stripped. An empty result does nothing.
        /// </summary>
        private void LocateFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            var nodeText = treeView1.SelectedNode.Text;
            var refKey = (string)treeView1.SelectedNode.Tag;
            string file = String.Empty;

            switch ( refKey )
            {
            case "$MAINASMKEY$":
                file = Path.Combine(Main.AsmPath, Main.AsmFile);
                break;
            case "$DRAFTFILEKEY$":
                var draftModel = DataModelExt.GetDraftModelByFile(Main.Data, nodeText);
                if ( draftModel != null )
                {
                    file = draftModel.File;
                    break;
                }
                PathUtil.FileResolve(Main.AsmPath, "", nodeText, out file);
                break;
            default:
                var mdl = DataModelExt.GetModelByKey(Main.Data, refKey);
                if ( mdl == null )
                {
                    var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, refKey);
                    mdl = ModelInfoUtil.CreateModelInfoFromOccurrence(refKey, occ);
                }
                if ( mdl != null ) file = PathUtil.StripFamilyName(mdl.File);


                break;
            }

            if ( String.IsNullOrEmpty(file) ) return;

            UIUtil.OpenFolderSelectFiles(file);
        }

        /// <summary>
        /// Prepares the model menu for the selected node: all quick actions start disabled and are
        /// enabled by model type. The menu is cancelled for nodes with no tag, missing-file
        /// placeholders and alternate-type models. Variable, property and export actions require a
        /// model already stored in Main.Data.
        /// </summary>
        private void CtxMenuModels_Opening(object sender, CancelEventArgs e)
        {
            tsiAddVariable.Enabled = false;
            tsiAddProperty.Enabled = false;
            tsiAddExport.Enabled = false;
            tsiAddFamily.Enabled = false;
            tsiAddMaterial.Enabled = false;
            tsiLocateFile.Visible = true;
            tsiOpenDrawing.Visible = false;

            var node = treeView1.SelectedNode;
            var refKey = (string)treeView1.SelectedNode?.Tag;
            if ( string.IsNullOrEmpty(refKey) )
            {
                e.Cancel = true;
                return;
            }

            if ( refKey == "$MISSINGFILEKEY$" )
            {
                e.Cancel = true;
                return;
            }

            // For a drawing node, the draft model is registered in Main.Data as a side effect of
            // opening the menu, so that its "DFT|" key resolves in the lookup below.
            if ( refKey == "$DRAFTFILEKEY$" )
            {
                var parentNode = node?.Parent;
                var refKeyParent = parentNode?.Text;
                if ( parentNode != null )
                {
                    ModelInfo mdlParent = null;
                    var refKeyRoot = (string)parentNode.Tag;
                    mdlParent = DataModelExt.GetModelByKey(Main.Data, refKeyRoot);
                    var dftmodel = ModelInfoUtil.CreateDraftModelInfoFromFile(Main.AsmPath, mdlParent, node.Text);
                    DataModelExt.AddOrUpdateDraftModel(Main.Data, dftmodel);
                    refKey = "DFT|" + dftmodel.Name;
                }
                tsiOpenDrawing.Visible = true;
            }

            var mdl = DataModelExt.GetModelByKey(Main.Data, refKey);
            if ( mdl != null )
            {
                tsiAddVariable.Enabled = true;
                tsiAddProperty.Enabled = true;
                tsiAddExport.Enabled = true;
            }
            if ( mdl == null )
            {
                var occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, refKey);
                mdl = ModelInfoUtil.CreateModelInfoFromOccurrence(refKey, occ);
            }

            if ( mdl == null ) return;
            // Materials are offered for parts, families for assembly families and Open Drawing for
            // drawings; alternate types and unknown types cancel the menu.
            switch ( mdl.Type )
            {
            case ModelInfo.EModelType.assembly:
                break;
            case ModelInfo.EModelType.assembly_fam:
                tsiAddFamily.Enabled = true;
                break;
            case ModelInfo.EModelType.part:
                tsiAddMaterial.Enabled = true;
                break;
            case ModelInfo.EModelType.drawing:
                tsiOpenDrawing.Visible = true;
                break;


            case ModelInfo.EModelType.assembly_alt:
            case ModelInfo.EModelType.part_alt:
            default:
                e.Cancel = true;
                break;
            }

        }

        /// <summary>
        /// Opens the selected drawing in Solid Edge; it acts only on draft nodes and warns instead
        /// of opening when the resolved path does not exist.
        /// </summary>
        private void TsiOpenDrawing_Click(object sender, EventArgs e)
        {
            var nodeText = treeView1.SelectedNode.Text;
            var refKey = (string)treeView1.SelectedNode.Tag;

            if ( refKey == "$DRAFTFILEKEY$" )
            {
                var draftModel = DataModelExt.GetDraftModelByFile(Main.Data, nodeText);
                string filePath;
                if ( draftModel == null )
                {

                    PathUtil.FileResolve(Main.AsmPath, "", nodeText, out filePath);
                }
                else
                {
                    filePath = draftModel.File;
                }

                if ( !File.Exists(filePath) )
                {
                    UIUtil.ShowWarningDialog(Main, $"File not found: {filePath}");
                    return;
                }

                Main.SEApp.Documents.Open(filePath);
                return;
            }
        }

        /// <summary>
        /// Quick action pattern shared by the handlers below: resolve the node's model, check the
        /// node so the model is stored and selected, then build inputs and actions.
        /// </summary>
        private void tsiAddVariable_Click(object sender, EventArgs e)
        {
            try
            {
                var model = GetModelFromSelectedNode();
                if ( model == null ) return;

                CheckSelectedNode();
                DoAddVariableAction(model);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Same pattern as tsiAddVariable_Click, producing property inputs and propertyset actions.
        /// </summary>
        private void tsiAddProperty_Click(object sender, EventArgs e)
        {
            try
            {
                var model = GetModelFromSelectedNode();
                if ( model == null ) return;

                CheckSelectedNode();
                DoAddPropertyAction(model);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Same pattern, producing the shared Export input and modelsaveas actions.
        /// </summary>
        private void tsiAddExport_Click(object sender, EventArgs e)
        {
            try
            {
                var model = GetModelFromSelectedNode();
                if ( model == null ) return;

                CheckSelectedNode();
                DoAddExportAction(model);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Same pattern, producing the FOA input and a modelreplace action.
        /// </summary>
        private void tsiAddFamily_Click(object sender, EventArgs e)
        {
            try
            {
                var model = GetModelFromSelectedNode();
                if ( model == null ) return;

                CheckSelectedNode();
                DoAddFamilyAction(model);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Same pattern, producing a material input and a materialset action.
        /// </summary>
        private void tsiAddMaterial_Click(object sender, EventArgs e)
        {
            try
            {
                var model = GetModelFromSelectedNode();
                if ( model == null ) return;

                CheckSelectedNode();
                DoAddMaterialAction(model);
            }
            catch ( Exception ex )
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        #region quickaction helpers
        /// <summary>
        /// Turns chosen driving variables into inputs: each one becomes a required double input, a
        /// dropdown when it has discrete values, and gets a variableset action whose expression
        /// reads that input. A name already used by an input, or a variable that already has a set
        /// action, stops the loop with a warning, which also skips the move to the inputs page.
        /// </summary>
        private void DoAddVariableAction(ModelInfo model)
        {
            if ( model == null ) return;

            List<VariableItem> vars = null;

            // Drawings are read from their file, loading it unactivated if needed; other models
            // read variables from the main document or occurrence resolved by key.
            if ( DataModelExt.IsDrawingModel(model) )
            {
                string filePath = model.File;
                vars = SolidEdgeUtil.GetVariables(Main.SEApp, filePath, SolidEdgeUtil.E_VarSelectorType.DrivingOnly, SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing);
            }
            else
            {
                var occ = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                vars = SolidEdgeUtil.GetVariables(occ, SolidEdgeUtil.E_VarSelectorType.DrivingOnly);
            }

            if ( vars is null || vars.Count == 0 )
            {
                var info = LanguageManager.LNG("pnlVariableRule_noDrivingVariables", "No driving variable(s) defined for model [{0}].");
                UIUtil.ShowWarningDialog(Main, string.Format(info, model.Name));
                return;
            }

            List<VariableItem> selected = new List<VariableItem>();
            var ret = FormVariableSelector.ShowVariableSelector(this,
                                                                Main.Settings.UserSettings,
                                                                model.Name,
                                                                true,   // allow mult
                                                                false,  // leave out overridden entity
                                                                FormVariableSelector.E_VarFilterType.DrivingOnly, // variable type
                                                                true,   // show name
                                                                vars,   // variables
                                                                "",     // selected
                                                                null,   // onlist changed
                                                                ref selected);
            if ( ret != DialogResult.OK || !selected.Any() ) { return; }

            InputField firstField = null;
            foreach ( var sel in selected )
            {
                // crate an input field
                var varName = sel.Name;
                var hasDiscretes = sel.DiscreteValues != null &&
                    sel.DiscreteValues.Length != 0;
                var existing = DataModelExt.GetFieldByName(Main.Data, varName);
                if ( existing != null )
                {
                    UIUtil.ShowWarningDialog(Main, string.Format(lng_input_exist, varName));
                    return;
                }

                InputField iField = new InputField();

                iField.Name = varName;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_param_enter", "Enter a value for parameter {0}", varName);
                iField.Description = sel.Description;
                iField.ControlType = InputField.EFieldControlType.textbox;
                iField.Required = true;
                iField.DataType = InputField.EFieldDataType.@double;
                // Each new field goes after the current last one; with a last position of 4, two
                // picked variables get 5 and 6.
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                if ( hasDiscretes )
                {
                    var uomLen = Main.Settings.UOMLength;
                    var lengthUom = UOMUtil.LengthUOM(uomLen);

                    var uomAng = Main.Settings.UOMAngle;
                    var angUom = UOMUtil.AngleUOM(uomAng);

                    iField.ControlType = InputField.EFieldControlType.dropdown;
                    foreach ( var disc in sel.DiscreteValues )
                    {
                        var fieldVal = new FieldValue();
                        var dbVal = disc;
                        // Discrete values are stored in the user's length or angle units with a
                        // prompt such as the value followed by the unit label; other types keep
                        // their raw value and get no prompt.
                        switch ( sel.UType )
                        {
                        case SolidEdgeUtil.E_UType.Length:
                            dbVal = UOMUtil.Length_Database_To_Unit(disc, uomLen);
                            fieldVal.Prompt = $"{SafeUtil.ValToStr(dbVal)} {lengthUom}";
                            break;
                        case SolidEdgeUtil.E_UType.Angle:
                            dbVal = UOMUtil.Angle_Database_To_Unit(disc, uomAng);
                            fieldVal.Prompt = $"{SafeUtil.ValToStr(dbVal)} {angUom}";
                            break;
                        default:
                            break;
                        }
                        fieldVal.Value = dbVal;
                        iField.Values.Add(fieldVal);
                    }
                }
                if ( firstField == null ) firstField = iField;

                // unit conversion
                var dbValue = sel.UValue;
                // The initial value is converted from database units to the user's units, so the
                // field shows what the user would type.
                switch ( sel.UType )
                {
                case SolidEdgeUtil.E_UType.Length:
                    iField.UomType = InputField.EFieldUomType.length;
                    iField.InitialValue = SafeUtil.ValToStr(UOMUtil.Length_Database_To_Unit(dbValue, Main.Settings.UOMLength));
                    break;
                case SolidEdgeUtil.E_UType.Angle:
                    iField.UomType = InputField.EFieldUomType.angle;
                    iField.InitialValue = SafeUtil.ValToStr(UOMUtil.Angle_Database_To_Unit(dbValue, Main.Settings.UOMAngle));
                    break;
                default:
                    iField.UomType = InputField.EFieldUomType.none;
                    iField.InitialValue = SafeUtil.ValToStr(sel.UValue);
                    break;
                }

                Main.Data.Inputs.Add(iField);

                // check if model already has Set *varName* Variable Action for this model
                var actExist = model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.variableset && act.RefEntity == varName);
                if ( actExist != null )
                {
                    UIUtil.ShowWarningDialog(Main, LanguageManager.LNG1("ucPageAssembly_varact_exist", "Set Variable action for '{0}' already exist in this model.", varName));
                    return; // only allow one variableset action for one variable in one model
                }

                ModelAction mAct = new ModelAction();
                mAct.Type = ModelAction.EActionType.variableset;
                mAct.RefEntity = varName;
                // Links the action to the new input through its variabilized name.
                mAct.Expression = "Input." + DataModelExt.VariabilizedName(iField);
                mAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(mAct);
            }
            // Jumps to the inputs page focused on the first field created in this call.
            if ( firstField != null )
            {
                Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(firstField));
            }
        }

        /// <summary>
        /// Turns chosen properties into optional string inputs, each with a propertyset action
        /// whose expression reads the input. Properties in the excluded categories and names are
        /// not offered. A name already used by an input stops the loop with a warning.
        /// </summary>
        private void DoAddPropertyAction(ModelInfo model)
        {
            if ( model == null ) return;

            var exclPropCats = Const.Def_ExcludedPropCategories;
            var exclPropNames = Const.Def_ExcludedPropProperties_Write;
            List<PropertyItem> props = null;
            if ( DataModelExt.IsDrawingModel(model) )
            {
                string filePath = model.File;
                props = SolidEdgeUtil.GetProperties(Main.SEApp, filePath, exclPropCats, exclPropNames, exportedOnly:false, allowEmpty:true);
            }
            else
            {
                var occ = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                props = SolidEdgeUtil.GetProperties(occ, exclPropCats, exclPropNames, exportedOnly: false, allowEmpty: true);
            }

            if ( props is null || props.Count() == 0 )
            {
                var info = LanguageManager.LNG("pnlPropertyRule_noProperties", "No properties defined for model [{0}].");
                UIUtil.ShowWarningDialog(Main, string.Format(info, model.Name));
                return;
            }

            var selected = new List<PropertyItem>();
            var ret = FormPropertySelector.ShowPropertySelector(this, 
                                                                Main.Settings.UserSettings, 
                                                                model.Name, 
                                                                true, //allow mult
                                                                props, 
                                                                "",   //selected name filter
                                                                ref selected);
            if ( ret != DialogResult.OK || !selected.Any() ) { return; }

            InputField firstField = null;
            foreach ( var sel in selected )
            {
                // crate an input field
                var propName = sel.Name;
                var existing = DataModelExt.GetFieldByName(Main.Data, propName);
                if ( existing != null )
                {
                    UIUtil.ShowWarningDialog(Main, string.Format(lng_input_exist, propName));
                    return;
                }

                InputField iField = new InputField();

                iField.Name = propName;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_prop_enter", "Enter a value for property {0}", propName);
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.textbox;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                // An empty property value stays empty; any other value is wrapped by
                // SafeUtil.AddQuote, presumably to form a string literal for the expression.
                iField.InitialValue = string.IsNullOrEmpty(sel.Value) ? "" : SafeUtil.AddQuote(sel.Value);
                if ( firstField == null ) firstField = iField;

                Main.Data.Inputs.Add(iField);

                // check if model already has Set Property Action for this model's property
                var actExist = model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.propertyset && act.RefEntity == propName);
                if ( actExist != null )
                {
                    UIUtil.ShowWarningDialog(Main, LanguageManager.LNG1("ucPageAssembly_propact_exist", "Set Property action for '{0}' already exist in this model.", propName));
                    return; // only allow one propertyset action for one variable in one model
                }

                ModelAction mAct = new ModelAction();
                mAct.Type = ModelAction.EActionType.propertyset;
                // The action stores the fully qualified property name, while the field uses the
                // plain name.
                mAct.RefEntity = sel.FullyQualifiedPropName();
                mAct.Expression = "Input." + DataModelExt.VariabilizedName(iField);
                mAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(mAct);
            }
            if ( firstField != null )
            {
                Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(firstField));
            }
        }

        /// <summary>
        /// Builds one material dropdown per part file, named from the file's base name. Example:
        /// "C:\\p\\bracket.par" gives the field "Material_bracket" and an action expression
        /// "Input.Material_bracket". Existing field values, or else the part's current material,
        /// are preselected; choices come from the materials of the assembly document.
        /// </summary>
        private void DoAddMaterialAction(ModelInfo model)
        {
            if ( model == null ) return;

            var name = System.IO.Path.GetFileNameWithoutExtension(model.File);
            var filename = System.IO.Path.GetFileName(model.File);
            var expField = $"Material_{name}";
            string matName = "";

            var selectedMats = new List<string>();
            InputField iField = DataModelExt.GetFieldByName(Main.Data, expField);
            if ( iField != null )
            {
                // Reusing an existing field's values means reopening the action shows the earlier
                // choice.
                selectedMats = iField.Values.Select(v => v.Value.ToString()).ToList();
            }

            if ( selectedMats.Count == 0 ) // need to get current part material
            {
                // if not by expression
                string err;
                matName = SolidEdgeActions.GetMaterialName(Main.KeyContext, model.Refkey, out err); // model in assembly, or part doc
                if ( !string.IsNullOrEmpty(matName) )
                {
                    selectedMats.Add(matName);
                }
            }

            var adMats = new List<string>();
            adMats = SolidEdgeUtil.GetMaterials(Main.AsmDoc as SolidEdgeDocument);

            var picked = FormValuePicker.ShowValuePickerMulti<string>(Main, null,
                LanguageManager.LNG1("ucPageAssembly_matCaption", "Select one or more materials for '{0}'", filename),
                Main.ImageList,
                adMats, //existing derived materials
                selectedMats, //selected materials
                "",
                LanguageManager.LNG("ucPageAssembly_matName", "Material Name"), //column title
                mat => "MATERIAL-SET", //as pfilter
                null, null, null);
            // Cancelling or picking nothing leaves the data unchanged.
            if ( picked == null || picked.Count == 0 ) return;

            if ( iField == null )
            {
                iField = new InputField();

                iField.Name = expField;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_matSel", "Select a material for {0}", filename);
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.dropdown;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                iField.InitialValue = string.IsNullOrEmpty(matName) ? string.Empty : SafeUtil.AddQuote(matName);

                Main.Data.Inputs.Add(iField);
            }

            // Values are replaced, not merged, so the field always matches the latest pick.
            iField.Values.Clear();
            picked.ForEach(mat => { iField.Values.Add(new FieldValue() { Value = mat }); });

            // check if model already has Set Material Action for this model
            var mAct = model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.materialset && act.RefEntity == "BY_EXP");
            // Only one materialset action with "BY_EXP" is kept per model; later picks reuse it.
            if ( mAct == null )
            {
                mAct = new ModelAction();
                mAct.Type = ModelAction.EActionType.materialset;
                mAct.RefEntity = "BY_EXP";
                mAct.Expression = "Input." + expField;
                mAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(mAct);
            }
            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        /// <summary>
        /// Manages one shared "Export" checkbox input and one conditioned modelsaveas action per
        /// format on the model. Existing actions are matched to formats by the quoted extension in
        /// their expression and preselected; picked formats are created or unsuppressed, and
        /// previously configured formats left unpicked are suppressed.
        /// </summary>
        private void DoAddExportAction(ModelInfo model)
        {
            if ( model == null ) return;

            var name = System.IO.Path.GetFileNameWithoutExtension(model.File);
            var filename = System.IO.Path.GetFileName(model.File);
            var expField = $"Export";

            var modelActs = model.ModelActions.Where(act => act.Type == ModelAction.EActionType.modelsaveas).ToList();

            List<string> fmtList = new List<string>();
            fmtList.Add("STP - 3D Step model format");
            fmtList.Add("JT    - 3D Parasolid model format");
            fmtList.Add("X_T - Jupiter Tasselation format");
            fmtList.Add("PDF - 2D/3D Adobe viewer format");
            fmtList.Add("PNG - 2D Bitmap graphics format");
            fmtList.Add("DXF - 2D Vector graphics format");

            var fmtMapper = new Dictionary<string, ModelAction>();
            var selFmt = new List<string>();
            foreach ( var act in modelActs )
            {
                // Map keys are the first three characters of each list entry, uppercased, so the
                // JT entry maps as "JT " with a trailing space, matching the Substring taken from
                // picked entries below.
                if ( act.Expression.Contains("\"stp\"") ) { selFmt.Add(fmtList[0]); fmtMapper.Add("STP", act); }
                else if ( act.Expression.Contains("\"jt\"") ) { selFmt.Add(fmtList[1]); fmtMapper.Add("JT ", act); }
                else if ( act.Expression.Contains("\"x_t\"") ) { selFmt.Add(fmtList[2]); fmtMapper.Add("X_T", act); }
                else if ( act.Expression.Contains("\"pdf\"") ) { selFmt.Add(fmtList[3]); fmtMapper.Add("PDF", act); }
                else if ( act.Expression.Contains("\"png\"") ) { selFmt.Add(fmtList[4]); fmtMapper.Add("PNG", act); }
                else if ( act.Expression.Contains("\"dxf\"") ) { selFmt.Add(fmtList[5]); fmtMapper.Add("DXF", act); }
                else continue;
            }

            var caption = LanguageManager.LNG1("ucPageAssembly_fmtCaption", "Select one or more export format for '{0}'", filename);
            var header = LanguageManager.LNG("ucPageAssembly_fmtType", "File format type");
            var picked = FormValuePicker.ShowValuePickerMulti<string>(Main, null, caption, Main.ImageList, fmtList, selFmt, "", header, fmt => "SAVE", null, null, null);
            // An empty pick returns before any action is changed.
            if ( picked.Count == 0 ) return;

            picked.ForEach(fmt =>
                {
                    string cd = fmt.Substring(0, 3).ToUpperInvariant();
                    if ( fmtMapper.ContainsKey(cd) )
                    {
                        fmtMapper[cd].Suppressed = false;
                        fmtMapper.Remove(cd);
                        return;
                    }

                    // Example: "STP - 3D Step model format" gives cd "STP" and newFormat
                    // "\"stp\"", so the action runs ChangeExt(Me.File,"stp") only when
                    // IsTagInString(Input.Export,"stp") holds. For "JT " the Trim drops the space,
                    // giving "\"jt\"".
                    var newFormat = $"\"{cd.ToLower().Trim()}\"";
                    ModelAction mAct = new ModelAction();
                    mAct.Type = ModelAction.EActionType.modelsaveas;
                    mAct.RefEntity = "";
                    mAct.Expression = $"ChangeExt(Me.File,{newFormat})";
                    mAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                    mAct.Conditioned = true;
                    mAct.RunCondition = $"IsTagInString(Input.{expField},{newFormat})";
                    model.ModelActions.Add(mAct);
                });
            // The loop body does not use fmt, so it suppresses every action still in fmtMapper,
            // namely formats configured before but not picked now.
            picked.ForEach(fmt =>
            {
                foreach ( var act in fmtMapper.Values )
                {
                    act.Suppressed = true;
                }
            }
            );

            var iField = DataModelExt.GetFieldByName(Main.Data, expField);
            if ( iField == null )
            {
                iField = new InputField();
                iField.Name = expField;
                iField.Label = LanguageManager.LNG("ucPageAssembly_fmtSel", "Select export formats");
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.checkbox;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                iField.InitialValue = "";
                Main.Data.Inputs.Add(iField);
            }

            // The checkbox values are rebuilt from the pick: each stores the three-letter code
            // that the run conditions test and shows the full entry as its prompt.
            iField.Values.Clear();
            picked.ForEach(fmt =>
            {
                string cd = fmt.Substring(0, 3).ToUpperInvariant();
                FieldValue fVal = new FieldValue();
                fVal.Value = cd;
                fVal.Prompt = fmt;
                iField.Values.Add(fVal);
            }
            );

            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }
        /// <summary>
        /// Adds family member replacement for an assembly model. Only one "FOA" input can exist in
        /// the whole document, so the call returns if it already exists. All members are
        /// preselected, the active member becomes the quoted initial value, and a modelreplace
        /// action with "BY_EXP" builds its target from "!" plus the chosen member.
        /// </summary>
        private void DoAddFamilyAction(ModelInfo model)
        {
            if ( model == null ) return;

            var name = System.IO.Path.GetFileNameWithoutExtension(model.File);
            var filename = System.IO.Path.GetFileName(model.File);
            var expField = "FOA";
            List<string> members = null;
            var growthOrigPart = string.Empty;

            // only supports assembly file
            if ( !DataModelExt.IsAssemblyModel(model) ) return;

            InputField iField = DataModelExt.GetFieldByName(Main.Data, expField);
            if ( iField != null ) return; // can only pick one foa member per model

            var mdl = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);

            // get foa members
            members = SolidEdgeUtil.GetFOAMembers(mdl);
            if ( members is null || members.Count == 0 ) return;

            // get active member
            growthOrigPart = SolidEdgeUtil.GetFOAMemberActive(mdl);

            var picked = FormValuePicker.ShowValuePickerMulti<string>(Main, null,
                                                                      $"Select one or more foa member for {filename}",
                                                                      Main.ImageList,
                                                                      members,   //all the choices
                                                                      members,   //selected member(s)
                                                                      "",
                                                                      "Member Name", //column title
                                                                      foa => "PARFAM", //as pfilter
                                                                      null, null, null);
            if ( picked == null || picked.Count == 0 ) return;

            iField = new InputField();
            iField.Name = expField;
            iField.Label = string.Format($"Select a member for {filename}");
            iField.Description = "";
            iField.ControlType = InputField.EFieldControlType.dropdown;
            iField.Required = false;
            iField.DataType = InputField.EFieldDataType.@string;
            iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
            iField.UomType = InputField.EFieldUomType.none;
            iField.InitialValue = string.IsNullOrEmpty(growthOrigPart) ? string.Empty : SafeUtil.AddQuote(growthOrigPart);

            Main.Data.Inputs.Add(iField);

            picked.ForEach(foa => { iField.Values.Add(new FieldValue() { Value = foa }); });

            // check if model already has Replace Model Action for this model
            var mAct = model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.modelreplace && act.RefEntity == "BY_EXP");
            if ( mAct == null )
            {
                mAct = new ModelAction();
                mAct.Type = ModelAction.EActionType.modelreplace;
                mAct.RefEntity = "BY_EXP";
                mAct.Expression = "\"!\" + Input." + expField;  // this "!" refers to foa member delimiter
                mAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(mAct);
            }
            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        #endregion

        /// <summary>
        /// Page resources are released first, while the controls still exist, then the container's
        /// components and the base control.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            PageDispose(disposing);

            if ( disposing && (components != null) )
            {
                components.Dispose();
            }

            base.Dispose(disposing);
        }

        /// <summary>
        /// Disposes any active picker and detaches the handlers added in OnInit; handlers wired in
        /// InitializeComponent stay attached. Clearing Main makes UpdatePageUI and FillResourceList
        /// return early if they are called afterwards. Errors are ignored.
        /// </summary>
        private void PageDispose(bool disposing)
        {
            try
            {
                if ( disposing )
                {
                    if ( _picker != null )
                    {
                        _picker.Dispose();
                        _picker = null;
                    }

                    if ( listViewFiles != null )
                    {
                        listViewFiles.DragDrop -= ListViewFiles_DragDrop;
                        listViewFiles.DragEnter -= ListViewFiles_DragEnter;
                        listViewFiles.ItemDrag -= ListViewFiles_ItemDrag;
                        listViewFiles.ItemMouseHover -= ListViewFiles_ItemMouseHover;
                        listViewFiles.KeyDown -= ListViewFiles_KeyDown;
                    }
                    treeView1.KeyDown -= TreeView1_KeyDown;
                    Main = null;
                }

            }
            catch ( Exception ) { }
        }

        #region Component Designer generated code

        /// <summary>
        /// Creates and lays out the page's controls: the checkbox tree and its toolbar in the upper
        /// split panel, the resource list with its header in the lower one, plus both context
        /// menus. It also wires the tree's check, select, key and mouse events and the menu
        /// handlers; texts set here are replaced by Translate.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.splitContainer1 = new System.Windows.Forms.SplitContainer();
            this.treeView1 = new System.Windows.Forms.TreeView();
            this.ctxMenuModels = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsiQuickActions = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddVariable = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddProperty = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddMaterial = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddFamily = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddExport = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiLocateFile = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiOpenDrawing = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripComponents = new System.Windows.Forms.ToolStrip();
            this.tsbSelectAll = new System.Windows.Forms.ToolStripButton();
            this.tsbUnselectAll = new System.Windows.Forms.ToolStripButton();
            this.tsbToggleSel = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbMode = new System.Windows.Forms.ToolStripButton();
            this.toolStripSeparator2 = new System.Windows.Forms.ToolStripSeparator();
            this.tsbAddSelected = new System.Windows.Forms.ToolStripButton();
            this.tsbMousePick = new System.Windows.Forms.ToolStripButton();
            this.listViewFiles = new System.Windows.Forms.ListView();
            this.ctxMenuResources = new System.Windows.Forms.ContextMenuStrip(this.components);
            this.tsiAddResources = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddSolidEdgeFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddImageFiles = new System.Windows.Forms.ToolStripMenuItem();
            this.toolStripMenuItem1 = new System.Windows.Forms.ToolStripSeparator();
            this.tsiAddCssNoLogo = new System.Windows.Forms.ToolStripMenuItem();
            this.tsiAddCssAndLogo = new System.Windows.Forms.ToolStripMenuItem();
            this.panelHeaderRes = new System.Windows.Forms.Panel();
            this.btnAddResource = new System.Windows.Forms.Button();
            this.btnResPanel = new System.Windows.Forms.Button();
            this.lblEmbedFileRes = new System.Windows.Forms.Label();
            this.panelHeaderTree = new System.Windows.Forms.Panel();
            this.btnReloadAsm = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.lblTreeHeader = new System.Windows.Forms.Label();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.customizedToolTip1 = new GardeFen.DesignConfigAddin.Controls.CustomizedToolTip();
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).BeginInit();
            this.splitContainer1.Panel1.SuspendLayout();
            this.splitContainer1.Panel2.SuspendLayout();
            this.splitContainer1.SuspendLayout();
            this.ctxMenuModels.SuspendLayout();
            this.toolStripComponents.SuspendLayout();
            this.ctxMenuResources.SuspendLayout();
            this.panelHeaderRes.SuspendLayout();
            this.panelHeaderTree.SuspendLayout();
            this.SuspendLayout();
            // 
            // splitContainer1
            // 
            this.splitContainer1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.splitContainer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.splitContainer1.Location = new System.Drawing.Point(0, 22);
            this.splitContainer1.Margin = new System.Windows.Forms.Padding(0);
            this.splitContainer1.Name = "splitContainer1";
            this.splitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal;
            // 
            // splitContainer1.Panel1
            // 
            this.splitContainer1.Panel1.Controls.Add(this.treeView1);
            this.splitContainer1.Panel1.Controls.Add(this.toolStripComponents);
            this.splitContainer1.Panel1MinSize = 300;
            this.splitContainer1.Panel2.Controls.Add(this.listViewFiles);
            this.splitContainer1.Panel2.Controls.Add(this.panelHeaderRes);
            this.splitContainer1.Panel2MinSize = 26;
            this.splitContainer1.Size = new System.Drawing.Size(316, 488);
            this.splitContainer1.SplitterDistance = 300;
            this.splitContainer1.TabIndex = 92;
            // 
            // treeView1
            // 
            this.treeView1.AllowDrop = true;
            this.treeView1.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.treeView1.CheckBoxes = true;
            this.treeView1.ContextMenuStrip = this.ctxMenuModels;
            this.treeView1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.treeView1.FullRowSelect = true;
            this.treeView1.HideSelection = false;
            this.treeView1.Indent = 18;
            this.treeView1.Location = new System.Drawing.Point(0, 27);
            this.treeView1.Margin = new System.Windows.Forms.Padding(0);
            this.treeView1.Name = "treeView1";
            this.treeView1.ShowNodeToolTips = true;
            this.treeView1.Size = new System.Drawing.Size(314, 271);
            this.treeView1.TabIndex = 91;
            this.treeView1.BeforeCheck += new System.Windows.Forms.TreeViewCancelEventHandler(this.treeView1_BeforeCheck);
            this.treeView1.AfterCheck += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterCheck);
            this.treeView1.AfterSelect += new System.Windows.Forms.TreeViewEventHandler(this.treeView1_AfterSelect);
            this.treeView1.KeyDown += new System.Windows.Forms.KeyEventHandler(this.treeView1_KeyDown);
            this.treeView1.MouseDown += new System.Windows.Forms.MouseEventHandler(this.treeView1_MouseDown);
            // 
            // ctxMenuModels
            // 
            this.ctxMenuModels.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.ctxMenuModels.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiQuickActions,
            this.toolStripMenuItem2,
            this.tsiLocateFile,
            this.tsiOpenDrawing});
            this.ctxMenuModels.Name = "ctxMenuModels";
            this.ctxMenuModels.Size = new System.Drawing.Size(185, 110);
            this.ctxMenuModels.Opening += new System.ComponentModel.CancelEventHandler(this.CtxMenuModels_Opening);
            // 
            // tsiQuickActions
            // 
            this.tsiQuickActions.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddVariable,
            this.tsiAddProperty,
            this.tsiAddMaterial,
            this.tsiAddFamily,
            this.tsiAddExport});
            this.tsiQuickActions.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Multiple_Values_16;
            this.tsiQuickActions.Name = "tsiQuickActions";
            this.tsiQuickActions.Size = new System.Drawing.Size(184, 26);
            this.tsiQuickActions.Text = "Quick Actions";
            // 
            // tsiAddVariable
            // 
            this.tsiAddVariable.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.CADvar_16;
            this.tsiAddVariable.Name = "tsiAddVariable";
            this.tsiAddVariable.Size = new System.Drawing.Size(184, 26);
            this.tsiAddVariable.Text = "Add Variables";
            this.tsiAddVariable.Click += new System.EventHandler(this.tsiAddVariable_Click);
            // 
            // tsiAddProperty
            // 
            this.tsiAddProperty.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.CADProp_16;
            this.tsiAddProperty.Name = "tsiAddProperty";
            this.tsiAddProperty.Size = new System.Drawing.Size(184, 26);
            this.tsiAddProperty.Text = "Add Properties";
            this.tsiAddProperty.Click += new System.EventHandler(this.tsiAddProperty_Click);
            // 
            // tsiAddMaterial
            // 
            this.tsiAddMaterial.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.material_set;
            this.tsiAddMaterial.Name = "tsiAddMaterial";
            this.tsiAddMaterial.Size = new System.Drawing.Size(184, 26);
            this.tsiAddMaterial.Text = "Add Materials";
            this.tsiAddMaterial.Click += new System.EventHandler(this.tsiAddMaterial_Click);
            // 
            // tsiAddFamily
            // 
            this.tsiAddFamily.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ReplaceComponent_16;
            this.tsiAddFamily.Name = "tsiAddFamily";
            this.tsiAddFamily.Size = new System.Drawing.Size(184, 26);
            this.tsiAddFamily.Text = "Add Families";
            this.tsiAddFamily.Click += new System.EventHandler(this.tsiAddFamily_Click);
            // 
            // tsiAddExport
            // 
            this.tsiAddExport.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ModelSave;
            this.tsiAddExport.Name = "tsiAddExport";
            this.tsiAddExport.Size = new System.Drawing.Size(184, 26);
            this.tsiAddExport.Text = "Add Exports";
            this.tsiAddExport.Click += new System.EventHandler(this.tsiAddExport_Click);
            // 
            // toolStripMenuItem2
            // 
            this.toolStripMenuItem2.Name = "toolStripMenuItem2";
            this.toolStripMenuItem2.Size = new System.Drawing.Size(181, 6);
            // 
            // tsiLocateFile
            // 
            this.tsiLocateFile.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.tsiLocateFile.Name = "tsiLocateFile";
            this.tsiLocateFile.Size = new System.Drawing.Size(184, 26);
            this.tsiLocateFile.Text = "Locate File";
            this.tsiLocateFile.Click += new System.EventHandler(this.LocateFileToolStripMenuItem_Click);
            // 
            // tsiOpenDrawing
            // 
            this.tsiOpenDrawing.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Open;
            this.tsiOpenDrawing.Name = "tsiOpenDrawing";
            this.tsiOpenDrawing.Size = new System.Drawing.Size(184, 26);
            this.tsiOpenDrawing.Text = "Open Drawing";
            this.tsiOpenDrawing.Click += new System.EventHandler(this.TsiOpenDrawing_Click);
            // 
            // toolStripComponents
            // 
            this.toolStripComponents.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden;
            this.toolStripComponents.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.toolStripComponents.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsbSelectAll,
            this.tsbUnselectAll,
            this.tsbToggleSel,
            this.toolStripSeparator1,
            this.tsbMode,
            this.toolStripSeparator2,
            this.tsbAddSelected,
            this.tsbMousePick});
            this.toolStripComponents.Location = new System.Drawing.Point(0, 0);
            this.toolStripComponents.Name = "toolStripComponents";
            this.toolStripComponents.Padding = new System.Windows.Forms.Padding(0);
            this.toolStripComponents.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.toolStripComponents.Size = new System.Drawing.Size(314, 27);
            this.toolStripComponents.TabIndex = 97;
            // 
            // tsbSelectAll
            // 
            this.tsbSelectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbSelectAll.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SelectAll_16;
            this.tsbSelectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbSelectAll.Name = "tsbSelectAll";
            this.tsbSelectAll.Size = new System.Drawing.Size(24, 24);
            this.tsbSelectAll.ToolTipText = "Select Children";
            this.tsbSelectAll.Click += new System.EventHandler(this.ToolStripButtonSelectAll_Click);
            // 
            // tsbUnselectAll
            // 
            this.tsbUnselectAll.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbUnselectAll.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.UnselectAll_16;
            this.tsbUnselectAll.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbUnselectAll.Name = "tsbUnselectAll";
            this.tsbUnselectAll.Size = new System.Drawing.Size(24, 24);
            this.tsbUnselectAll.ToolTipText = "Unselect Children";
            this.tsbUnselectAll.Click += new System.EventHandler(this.ToolStripButtonUnselectAll_Click);
            // 
            // tsbToggleSel
            // 
            this.tsbToggleSel.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbToggleSel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.SelectInverse_16;
            this.tsbToggleSel.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbToggleSel.Name = "tsbToggleSel";
            this.tsbToggleSel.Size = new System.Drawing.Size(24, 24);
            this.tsbToggleSel.ToolTipText = "Toggle Children Selection";
            this.tsbToggleSel.Click += new System.EventHandler(this.ToolStripButtonToggleSel_Click);
            // 
            // toolStripSeparator1
            // 
            this.toolStripSeparator1.Name = "toolStripSeparator1";
            this.toolStripSeparator1.Size = new System.Drawing.Size(6, 27);
            // 
            // tsbMode
            // 
            this.tsbMode.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
            this.tsbMode.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Expand;
            this.tsbMode.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbMode.Name = "tsbMode";
            this.tsbMode.Size = new System.Drawing.Size(24, 24);
            this.tsbMode.ToolTipText = "Tree Mode / List Mode";
            this.tsbMode.Click += new System.EventHandler(this.toolStripTreeMode_Click);
            // 
            // toolStripSeparator2
            // 
            this.toolStripSeparator2.Name = "toolStripSeparator2";
            this.toolStripSeparator2.Size = new System.Drawing.Size(6, 27);
            // 
            // tsbAddSelected
            // 
            this.tsbAddSelected.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Selected;
            this.tsbAddSelected.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbAddSelected.Name = "tsbAddSelected";
            this.tsbAddSelected.Size = new System.Drawing.Size(100, 24);
            this.tsbAddSelected.Text = "Add Selected";
            this.tsbAddSelected.ToolTipText = "Add pathfinder selected models";
            this.tsbAddSelected.Click += new System.EventHandler(this.toolStripAddSelected_Click);
            // 
            // tsbMousePick
            // 
            this.tsbMousePick.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Model_Picker_16;
            this.tsbMousePick.ImageTransparentColor = System.Drawing.Color.Magenta;
            this.tsbMousePick.Name = "tsbMousePick";
            this.tsbMousePick.Size = new System.Drawing.Size(100, 24);
            this.tsbMousePick.Text = "Model Picker";
            this.tsbMousePick.ToolTipText = "Pick model to check from assembly";
            this.tsbMousePick.Click += new System.EventHandler(this.TsbMousePick_Click);
            // 
            // listViewFiles
            // 
            this.listViewFiles.AllowDrop = true;
            this.listViewFiles.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.listViewFiles.ContextMenuStrip = this.ctxMenuResources;
            this.listViewFiles.Dock = System.Windows.Forms.DockStyle.Fill;
            this.listViewFiles.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.None;
            this.listViewFiles.HideSelection = false;
            this.listViewFiles.Location = new System.Drawing.Point(0, 22);
            this.listViewFiles.Name = "listViewFiles";
            this.listViewFiles.ShowGroups = false;
            this.listViewFiles.ShowItemToolTips = true;
            this.listViewFiles.Size = new System.Drawing.Size(314, 160);
            this.listViewFiles.TabIndex = 1;
            this.customizedToolTip1.SetToolTip(this.listViewFiles, "Resources");
            this.listViewFiles.UseCompatibleStateImageBehavior = false;
            this.listViewFiles.MouseDoubleClick += new System.Windows.Forms.MouseEventHandler(this.listViewFiles_MouseDoubleClick);
            // 
            // ctxMenuResources
            // 
            this.ctxMenuResources.ImageScalingSize = new System.Drawing.Size(20, 20);
            this.ctxMenuResources.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddResources});
            this.ctxMenuResources.Name = "ctxMenuResources";
            this.ctxMenuResources.Size = new System.Drawing.Size(154, 30);
            this.ctxMenuResources.Opening += new System.ComponentModel.CancelEventHandler(this.ctxMenuResources_Opening);
            // 
            // tsiAddResources
            // 
            this.tsiAddResources.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.tsiAddSolidEdgeFiles,
            this.tsiAddImageFiles,
            this.toolStripMenuItem1,
            this.tsiAddCssNoLogo,
            this.tsiAddCssAndLogo});
            this.tsiAddResources.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.AddModel_16;
            this.tsiAddResources.Name = "tsiAddResources";
            this.tsiAddResources.Size = new System.Drawing.Size(153, 26);
            this.tsiAddResources.Text = "Add resources";
            // 
            // tsiAddSolidEdgeFiles
            // 
            this.tsiAddSolidEdgeFiles.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Model_Picker_16;
            this.tsiAddSolidEdgeFiles.Name = "tsiAddSolidEdgeFiles";
            this.tsiAddSolidEdgeFiles.Size = new System.Drawing.Size(211, 22);
            this.tsiAddSolidEdgeFiles.Text = "Embed Solid Edge Files";
            this.tsiAddSolidEdgeFiles.Click += new System.EventHandler(this.tsiAddSolidEdgeFiles_Click);
            // 
            // tsiAddImageFiles
            // 
            this.tsiAddImageFiles.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.BrowsedDocuments_16;
            this.tsiAddImageFiles.Name = "tsiAddImageFiles";
            this.tsiAddImageFiles.Size = new System.Drawing.Size(211, 22);
            this.tsiAddImageFiles.Text = "Browse Image Files";
            this.tsiAddImageFiles.Click += new System.EventHandler(this.tsiAddImageFiles_Click);
            // 
            // toolStripMenuItem1
            // 
            this.toolStripMenuItem1.Name = "toolStripMenuItem1";
            this.toolStripMenuItem1.Size = new System.Drawing.Size(208, 6);
            // 
            // tsiAddCssNoLogo
            // 
            this.tsiAddCssNoLogo.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Properties_16;
            this.tsiAddCssNoLogo.Name = "tsiAddCssNoLogo";
            this.tsiAddCssNoLogo.Size = new System.Drawing.Size(211, 22);
            this.tsiAddCssNoLogo.Text = "Add CSS Template";
            this.tsiAddCssNoLogo.Click += new System.EventHandler(this.tsiAddCssNoLogo_Click);
            // 
            // tsiAddCssAndLogo
            // 
            this.tsiAddCssAndLogo.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.RuleAdd_16;
            this.tsiAddCssAndLogo.Name = "tsiAddCssAndLogo";
            this.tsiAddCssAndLogo.Size = new System.Drawing.Size(211, 22);
            this.tsiAddCssAndLogo.Text = "Add CSS Template + Logo";
            this.tsiAddCssAndLogo.Click += new System.EventHandler(this.tsiAddCssAndLogo_Click);
            // 
            // panelHeaderRes
            // 
            this.panelHeaderRes.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(225)))), ((int)(((byte)(225)))), ((int)(((byte)(225)))));
            this.panelHeaderRes.Controls.Add(this.btnAddResource);
            this.panelHeaderRes.Controls.Add(this.btnResPanel);
            this.panelHeaderRes.Controls.Add(this.lblEmbedFileRes);
            this.panelHeaderRes.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeaderRes.Location = new System.Drawing.Point(0, 0);
            this.panelHeaderRes.Name = "panelHeaderRes";
            this.panelHeaderRes.Padding = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.panelHeaderRes.Size = new System.Drawing.Size(314, 22);
            this.panelHeaderRes.TabIndex = 0;
            // 
            // btnAddResource
            // 
            this.btnAddResource.BackColor = System.Drawing.Color.Transparent;
            this.btnAddResource.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnAddResource.FlatAppearance.BorderSize = 0;
            this.btnAddResource.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnAddResource.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.AddModel_16;
            this.btnAddResource.Location = new System.Drawing.Point(270, 0);
            this.btnAddResource.Margin = new System.Windows.Forms.Padding(0);
            this.btnAddResource.Name = "btnAddResource";
            this.btnAddResource.Size = new System.Drawing.Size(20, 22);
            this.btnAddResource.TabIndex = 95;
            this.toolTip1.SetToolTip(this.btnAddResource, "Add Resource");
            this.btnAddResource.UseVisualStyleBackColor = false;
            this.btnAddResource.Click += new System.EventHandler(this.BtnAddResource_Click);
            // 
            // btnResPanel
            // 
            this.btnResPanel.BackColor = System.Drawing.Color.Transparent;
            this.btnResPanel.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnResPanel.FlatAppearance.BorderSize = 0;
            this.btnResPanel.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnResPanel.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.ArrowUp_16;
            this.btnResPanel.Location = new System.Drawing.Point(290, 0);
            this.btnResPanel.Margin = new System.Windows.Forms.Padding(0);
            this.btnResPanel.Name = "btnResPanel";
            this.btnResPanel.Size = new System.Drawing.Size(22, 22);
            this.btnResPanel.TabIndex = 91;
            this.toolTip1.SetToolTip(this.btnResPanel, "Show/Hide file resource panel");
            this.btnResPanel.UseVisualStyleBackColor = false;
            this.btnResPanel.Click += new System.EventHandler(this.ButtonResPanel_Click);
            // 
            // lblEmbedFileRes
            // 
            this.lblEmbedFileRes.BackColor = System.Drawing.Color.Transparent;
            this.lblEmbedFileRes.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblEmbedFileRes.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblEmbedFileRes.ForeColor = System.Drawing.Color.Black;
            this.lblEmbedFileRes.Location = new System.Drawing.Point(2, 0);
            this.lblEmbedFileRes.Name = "lblEmbedFileRes";
            this.lblEmbedFileRes.Size = new System.Drawing.Size(310, 22);
            this.lblEmbedFileRes.TabIndex = 90;
            this.lblEmbedFileRes.Text = "Embedded File Resources ";
            this.lblEmbedFileRes.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // panelHeaderTree
            // 
            this.panelHeaderTree.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(225)))), ((int)(((byte)(225)))), ((int)(((byte)(225)))));
            this.panelHeaderTree.Controls.Add(this.btnReloadAsm);
            this.panelHeaderTree.Controls.Add(this.btnHelp);
            this.panelHeaderTree.Controls.Add(this.lblTreeHeader);
            this.panelHeaderTree.Dock = System.Windows.Forms.DockStyle.Top;
            this.panelHeaderTree.Location = new System.Drawing.Point(0, 0);
            this.panelHeaderTree.Margin = new System.Windows.Forms.Padding(0);
            this.panelHeaderTree.Name = "panelHeaderTree";
            this.panelHeaderTree.Padding = new System.Windows.Forms.Padding(2, 0, 2, 0);
            this.panelHeaderTree.Size = new System.Drawing.Size(316, 22);
            this.panelHeaderTree.TabIndex = 90;
            // 
            // btnReloadAsm
            // 
            this.btnReloadAsm.BackColor = System.Drawing.Color.Transparent;
            this.btnReloadAsm.Cursor = System.Windows.Forms.Cursors.Hand;
            this.btnReloadAsm.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnReloadAsm.FlatAppearance.BorderSize = 0;
            this.btnReloadAsm.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnReloadAsm.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.Reload_16;
            this.btnReloadAsm.Location = new System.Drawing.Point(274, 0);
            this.btnReloadAsm.Margin = new System.Windows.Forms.Padding(0);
            this.btnReloadAsm.Name = "btnReloadAsm";
            this.btnReloadAsm.Size = new System.Drawing.Size(20, 22);
            this.btnReloadAsm.TabIndex = 88;
            this.toolTip1.SetToolTip(this.btnReloadAsm, "Reload");
            this.btnReloadAsm.UseVisualStyleBackColor = false;
            this.btnReloadAsm.Click += new System.EventHandler(this.BtnReloadAsm_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.BackColor = System.Drawing.Color.Transparent;
            this.btnHelp.Cursor = System.Windows.Forms.Cursors.Help;
            this.btnHelp.Dock = System.Windows.Forms.DockStyle.Right;
            this.btnHelp.FlatAppearance.BorderSize = 0;
            this.btnHelp.FlatStyle = System.Windows.Forms.FlatStyle.Flat;
            this.btnHelp.Image = global::GardeFen.DesignConfigAddin.Properties.Resources.about;
            this.btnHelp.Location = new System.Drawing.Point(294, 0);
            this.btnHelp.Margin = new System.Windows.Forms.Padding(0);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(20, 22);
            this.btnHelp.TabIndex = 90;
            this.toolTip1.SetToolTip(this.btnHelp, "Help");
            this.btnHelp.UseVisualStyleBackColor = false;
            this.btnHelp.Click += new System.EventHandler(this.btnLeft_Click);
            // 
            // lblTreeHeader
            // 
            this.lblTreeHeader.BackColor = System.Drawing.Color.Transparent;
            this.lblTreeHeader.Dock = System.Windows.Forms.DockStyle.Fill;
            this.lblTreeHeader.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblTreeHeader.ForeColor = System.Drawing.Color.Black;
            this.lblTreeHeader.Location = new System.Drawing.Point(2, 0);
            this.lblTreeHeader.Name = "lblTreeHeader";
            this.lblTreeHeader.Size = new System.Drawing.Size(312, 22);
            this.lblTreeHeader.TabIndex = 89;
            this.lblTreeHeader.Text = "Select Components To Configure";
            this.lblTreeHeader.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            // 
            // customizedToolTip1
            // 
            this.customizedToolTip1.AutomaticDelay = 1000;
            this.customizedToolTip1.AutoSize = true;
            this.customizedToolTip1.BorderColor = System.Drawing.Color.Gray;
            this.customizedToolTip1.OwnerDraw = true;
            this.customizedToolTip1.ShowAlways = true;
            this.customizedToolTip1.Size = new System.Drawing.Size(200, 60);
            // 
            // ucPageAssembly
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.Controls.Add(this.splitContainer1);
            this.Controls.Add(this.panelHeaderTree);
            this.Margin = new System.Windows.Forms.Padding(0);
            this.Name = "ucPageAssembly";
            this.Size = new System.Drawing.Size(316, 510);
            this.EnabledChanged += new System.EventHandler(this.ucPageAssembly_EnabledChanged);
            this.splitContainer1.Panel1.ResumeLayout(false);
            this.splitContainer1.Panel1.PerformLayout();
            this.splitContainer1.Panel2.ResumeLayout(false);
            ((System.ComponentModel.ISupportInitialize)(this.splitContainer1)).EndInit();
            this.splitContainer1.ResumeLayout(false);
            this.ctxMenuModels.ResumeLayout(false);
            this.toolStripComponents.ResumeLayout(false);
            this.toolStripComponents.PerformLayout();
            this.ctxMenuResources.ResumeLayout(false);
            this.panelHeaderRes.ResumeLayout(false);
            this.panelHeaderTree.ResumeLayout(false);
            this.ResumeLayout(false);

        }

        #endregion
    }
}
