/*
 * Builds the wizard page where the user chooses which assembly components, drawings and embedded
 * file resources take part in the configuration data in Main.Data. The host calls OnInit, then
 * OnEnterPage, OnLeavePage and OnReloadPage. A fill rebuilds treeViewAsm either as the occurrence
 * hierarchy (tree mode) or as a flat list of stored models (list mode). Before each fill, selected
 * models and drafts are tagged "CHECK"; node creation clears the tag, so tags left standing mark
 * orphans, and they are cleared in the fill's finally block. Checking a node updates the data
 * through treeView1_AfterCheck, while the context menu's quick actions add inputs and model
 * actions and then open the inputs page.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Diagnostics;
using System.IO;
using System.Linq;
using System.Reflection;
using System.Text;
using System.Windows.Forms;

using SolidEdge.Assembly.Interop;

using GardeFen.Configurator.RDAppContext;
using GardeFen.Configurator.RDFoundationModel;
using GardeFen.Managers;
using GardeFen.VisualBasic.Utility;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    using GardeFen.DesignConfigAddin.Controls;
    using GardeFen.DesignConfigAddin.Models;

    public partial class ucPageAssembly : UserControl, IWizardPage<MyEdgeBarControl>
    {
        /// <summary>
        /// Host edge bar control, set by OnInit. Nearly every method reads Main.Data,
        /// Main.KeyContext, Main.SEApp or Main.Settings through it, so none of them may run before
        /// OnInit. PageDispose sets it to null, and after that UpdatePageUI does nothing.
        /// </summary>
        private MyEdgeBarControl Main;
        /// <summary>
        /// True while the resource list at the bottom is expanded. UpdatePageUI turns this flag
        /// into the splitter position, whether the splitter can be dragged, and the arrow image on
        /// btnResPanel.
        /// </summary>
        private bool resPanelOpen;

        /// <summary>
        /// Localizable texts. The constructor gives them English defaults and Translate replaces
        /// them. lng_pageDesc is also put back on the Solid Edge status bar when mouse picking
        /// ends, and lng_selectComponents is shown there while picking runs.
        /// </summary>
        private string lng_pageDesc;
        private string lng_selectComponents;
        private string lng_delModelConfirm;
        private string lng_addRes_filter;
        private string lng_addRes_title;
        private string lng_input_exist;
        /// <summary>
        /// The flag text labels the "apply to several models" option in the property, material and
        /// facestyle pickers. The other text is the caption of the model chooser opened by
        /// SelectModels.
        /// </summary>
        private string lng_multimodel_flag;
        private string lng_multimodel_text;

        // Largest file size allowed as embedded resource (512 KB)
        const long MaxResourceFileSize = 524288L;

        #region Constructors

        /// <summary>
        /// Puts English defaults in the text fields before InitializeComponent, so every field
        /// holds a usable value even if Translate is never called. Translate later passes these
        /// same values to LanguageManager.LNG as its second argument.
        /// </summary>
        public ucPageAssembly() {
            lng_pageDesc = "Select models involved into configuration modeling rules.";
            lng_selectComponents = "Please pick from assembly window all model components to include, then press 'Esc' to complete";

            lng_delModelConfirm = "Model [{0}] has linked rules. Do you want to delete it?";
            lng_addRes_filter = "Solid Edge Files (*.asm;*.par;*.psm;*.dft)|*.asm;*.par;*.psm;*.dft|Image files (*.png;*.jpg;*.bmp)|*.png;*.jpg;*.bmp|Custom CSS file (player.css)|player.css";
            lng_addRes_title = "Select a file to embed as resource into SolidEdge document";
            lng_input_exist = "An input field named '{0}' already exist.";
            lng_multimodel_flag = "Apply to multiple models";
            lng_multimodel_text = "Extend selection to other models";

            // Builds the designer controls and wires the designer's handlers. The drag-and-drop,
            // hover, Escape-key and tooltip-image handlers need Main, so they are attached later
            // in OnInit.
            InitializeComponent();
        }

        #endregion

        #region Methods

        /// <summary>
        /// Refreshes every visible text through LanguageManager. The fields keep their current
        /// value as the second argument, and the control texts repeat their English wording. It
        /// overwrites lblTreeHeader, so a message set with SetUIErrorMsg is replaced the next time
        /// the page is translated.
        /// </summary>
        void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPageAssembly_desc", lng_pageDesc);
            lng_selectComponents = LanguageManager.LNG("ucPageAssembly_selectComponents", lng_selectComponents);

            lng_delModelConfirm = LanguageManager.LNG("ucPageAssembly_delModelConfirm", lng_delModelConfirm);
            lng_addRes_filter = LanguageManager.LNG("ucPageAssembly_addRes_filter", lng_addRes_filter);
            lng_addRes_title = LanguageManager.LNG("ucPageAssembly_addRes_title", lng_addRes_title);
            lng_input_exist = LanguageManager.LNG("ucPageAssembly_input_exist", lng_input_exist);

            // The two header labels are set here instead of in the designer text, which ends with
            // a trailing space.
            lblEmbedFileRes.Text = LanguageManager.LNG("ucPageAssembly_lblEmbedFileRes", "Embedded File Resources");
            lblTreeHeader.Text = LanguageManager.LNG("ucPageAssembly_lblTreeHeader", "Select Components To Configure");

            toolTip1.SetToolTip(btnResPanel, LanguageManager.LNG("ucPageAssembly_tipShowHideRes", "Show/Hide file resources"));
            toolTip1.SetToolTip(btnReloadAsm, LanguageManager.LNG("ucPageAssembly_tipReload", "Reload"));
            toolTip1.SetToolTip(btnHelp, CommonStrings.Help);
            toolTip1.SetToolTip(btnAddResource, LanguageManager.LNG("ucPageAssembly_tipAddRes", "Add Resource"));

            tsbSelectAll.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbSelectAll", "Select Children");
            tsbUnselectAll.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbUnselectAll", "Unselect Children");
            tsbToggleSel.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbToggleSel", "Toggle Children Selection");

            tsbMousePick.Text = LanguageManager.LNG("ucPageAssembly_tsbMousePick", "Model Picker");
            tsbMousePick.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbMousePickTip", "Pick model from assembly");
            tsbAddSelected.Text = LanguageManager.LNG("ucPageAssembly_tsbAddSelected", "Add Selected");
            tsbAddSelected.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbAddSelectedTip", "Add pathfinder selected models");
            tsbMode.ToolTipText = LanguageManager.LNG("ucPageAssembly_tsbModeTip", "Tree Mode / List Mode");

            tsiAddResources.Text = LanguageManager.LNG("ucPageAssembly_tsiAddResources", "Add Resources");
            tsiAddCssAndLogo.Text = LanguageManager.LNG("ucPageAssembly_tsiAddCssAndLogo", "Add CSS Template + Logo");
            tsiAddCssNoLogo.Text = LanguageManager.LNG("ucPageAssembly_tsiAddCssNoLogo", "Add CSS Template");
            tsiAddImageFiles.Text = LanguageManager.LNG("ucPageAssembly_tsiAddImageFiles", "Browse Image Files");
            tsiAddSolidEdgeFiles.Text = LanguageManager.LNG("ucPageAssembly_tsiAddSolidEdgeFiles", "Embed Solid Edge Files");

            tsiLocateFile.Text = LanguageManager.LNG("ucPageAssembly_tsiLocateFile", "Locate File");
            tsiOpenDrawing.Text = LanguageManager.LNG("ucPageAssembly_tsiOpenDrawing", "Open Drawing");
            tsiAddDrawing.Text = LanguageManager.LNG("ucPageAssembly_tsiAddDrawing", "Add Drawing");

            tsiQuickActions.Text = LanguageManager.LNG("ucPageAssembly_tsiQuickActions", "Quick Actions");
            tsiAddVariable.Text = LanguageManager.LNG("ucPageAssembly_tsiAddVariable", "Add Variables");
            tsiAddProperty.Text = LanguageManager.LNG("ucPageAssembly_tsiAddProperty", "Add Properties");
            tsiAddMaterial.Text = LanguageManager.LNG("ucPageAssembly_tsiAddMaterial", "Add Materials");
            tsiAddFamily.Text = LanguageManager.LNG("ucPageAssembly_tsiAddFamily", "Add Families");
            tsiAddExport.Text = LanguageManager.LNG("ucPageAssembly_tsiAddExport", "Add Exports");
            tsiAddFacestyle.Text = LanguageManager.LNG("ucPageAssembly_tsiAddFacestyle", "Add Facestyles");

            // The multi-model texts are translated last, but before anything reads them. The quick
            // actions use them only after a user has opened a context menu.
            lng_multimodel_flag = LanguageManager.LNG("ucPageAssembly_multimodel_flag", lng_multimodel_flag);
            lng_multimodel_text = LanguageManager.LNG("ucPageAssembly_multimodel_text", lng_multimodel_text);

            tsiAddDrawing.Text = LanguageManager.LNG("ucPageAssembly_tsiAddDrawing", "Add Drawing");
            tsiRenameDrawing.Text = LanguageManager.LNG("ucPageAssembly_tsiRenDrawing", "Rename Drawing");

        }

        /// <summary>
        /// Called by the host with its edge bar control. Main must be set before ApplyTheme, which
        /// reads Main.Settings, and before any handler that reaches the data. Any exception is
        /// shown in a dialog instead of propagating to the host.
        /// </summary>
        public void OnInit(MyEdgeBarControl edgeBarControl)
        {
            try
            {
                this.Main = edgeBarControl;
                Translate();
                ApplyTheme();

                // In high-DPI mode the add-resource icon is scaled to 24 pixels and the tree rows
                // are made 32 pixels tall.
                if (Main.IsHighDPIMode)
                {
                    btnAddResource.Image = UIUtil.AdjustImageSize(btnAddResource.Image, 24);
                    treeViewAsm.ItemHeight = 32;
                }

                // Fix tooltip issue when using Theme. 'SystemInformation' from tool tip get bad values in Win10
                UIUtil.MakeToolTipOwnerDraw(toolStripComponents);
                UIUtil.MakeToolTipOwnerDraw(toolTip1);

                // Tree icons come from the host's shared ImageList. So every ImageKey set on nodes
                // in this page ("ASM", "MISSINGFILE", "CHECK" and the keys from
                // GetIconKeyFromModelType) has to exist in that list.
                treeViewAsm.ImageList = Main.ImageList;

                toolStripComponents.Renderer = new UIUtil.ToolStripRendererEx(Color.Transparent);
                // This is a second KeyDown handler next to the designer's treeView1_KeyDown. This
                // one only ends mouse picking on Escape, while the designer one deletes models in
                // list mode. Both run on each key press.
                treeViewAsm.KeyDown += new KeyEventHandler(TreeView1_KeyDown);
                // The final splitter position is set by the UpdatePageUI call at the end of this
                // method, using resPanelOpen.
                splitContainer1.SplitterDistance = 5000;  // Extend to the whole height, before filling components

                // Update all OS icon from ImageList
                UIUtil.FixTreeImageList(this.treeViewAsm, this.Main.ImageList, this.Main.IsHighDPIMode);

                // ListView 
                listViewFiles.SmallImageList = Main.SystemImageList.SmallIconsImageList;
                // The small and large lists are both taken from the system icon list, so the index
                // from GetIconIndex in FillResourceList fits either view.
                listViewFiles.LargeImageList = Main.SystemImageList.LargeIconsImageList;

                listViewFiles.AllowDrop = true;
                // Every handler attached in this block is detached again in PageDispose. Any new
                // handler added here needs a matching removal there.
                listViewFiles.DragDrop += new DragEventHandler(ListViewFiles_DragDrop);
                listViewFiles.DragEnter += new DragEventHandler(ListViewFiles_DragEnter);
                listViewFiles.ItemDrag += new ItemDragEventHandler(ListViewFiles_ItemDrag);
                listViewFiles.ItemMouseHover += new ListViewItemMouseHoverEventHandler(ListViewFiles_ItemMouseHover);
                listViewFiles.KeyDown += new KeyEventHandler(ListViewFiles_KeyDown);

                // The customized tooltip raises this event to get a preview image and text before
                // it shows for a control. The handler reads the hovered resource that
                // ListViewFiles_ItemMouseHover stored.
                customizedToolTip1.TooltipImageGetter += new EventHandler<TooltipImageEventArgs>(CustomizedToolTip1_TooltipImageGetter);

                if (Main.IsHighDPIMode)
                {
                    this.toolStripComponents.ImageScalingSize = new Size(24, 24);
                }

                // Refill tree only if it empty
                if (this.treeViewAsm.Nodes.Count == 0)
                {
                    // The tree is filled only when it is empty, so a repeated OnInit keeps the
                    // current nodes and their check boxes. OnReloadPage and the mode button
                    // rebuild it on purpose.
                    FillAssemblyTree();
                }

                // Runs last so the toolbar buttons and the splitter match the tree and resource
                // state just built.
                UpdatePageUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Runs each time the page becomes active. It clears the node selection and highlight,
        /// stops any mouse picking, and rebuilds the resource list from Main.Data.Resources. The
        /// assembly tree itself is left as it was.
        /// </summary>
        public void OnEnterPage(string options)
        {
            ClearTreeSelection();

            FillResourceList();
            UpdatePageUI();
        }

        /// <summary>
        /// ClearTreeSelection already ends mouse picking, which disposes the picker and sets
        /// _picker to null. The check below acts only if a picker is still set after that.
        /// </summary>
        public void OnLeavePage()
        {
            // Editing data are disregarded when switching pages

            ClearTreeSelection();

            if (_picker != null)
                _picker.Dispose();
        }

        /// <summary>
        /// Full rebuild of the theme, the tree and the resource list. The resource panel is opened
        /// when the data holds any resource, but is not closed here, so an open panel stays open on
        /// an empty list.
        /// </summary>
        public void OnReloadPage()
        {
            ApplyTheme();

            FillAssemblyTree();
            FillResourceList();

            // Opening the panel only changes resPanelOpen. The splitter is moved by the
            // UpdatePageUI call that follows.
            if (Main.Data.Resources.Count > 0) resPanelOpen = true;

            UpdatePageUI();
        }

        /// <summary>
        /// Empties the tree and closes the resource panel. Main.Data is not changed.
        /// </summary>
        public void OnClearPage()
        {
            CloseAssemblyTree();
        }

        public void OnLockPage(bool value)
        {
        }

        public void OnTranslatePage() { Translate(); }

        public void OnThemeChange() { ApplyTheme(); }

        // Perform validation or sync data from gui to variable before Save event if CancelClose is passed true
        public void OnBeforeSave() { }

        public void OnSearchNext(string text) { DoSearchNext(text); }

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
        /// Tells the host what the page supports: search, translation, reload and help are offered,
        /// but the page has no save of its own.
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

        /// <summary>
        /// Applies the header colors from Const and brightens the three header button icons when
        /// the dark theme is active. btnResPanel is adjusted in UpdatePageUI instead, because its
        /// image is replaced each time the panel opens or closes.
        /// </summary>
        void ApplyTheme()
        {
            panelHeaderTree.BackColor = Const.Header_Background_Color;
            panelHeaderRes.BackColor = Const.Header_Background_Color;

            lblTreeHeader.ForeColor = Const.Header_Foreground_Color;
            lblEmbedFileRes.ForeColor = Const.Header_Foreground_Color;

            UIUtil.AdjustImageByTheme(btnReloadAsm, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
            UIUtil.AdjustImageByTheme(btnHelp, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
            UIUtil.AdjustImageByTheme(btnAddResource, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, false);
        }

        /// <summary>
        /// Wired to btnHelp in the designer.
        /// </summary>
        private void btnLeft_Click(object sender, EventArgs e)
        {
            OnHelp();
        }

        /// <summary>
        /// The reload button runs the same full rebuild as the host's reload.
        /// </summary>
        private void BtnReloadAsm_Click(object sender, EventArgs e)
        {
            OnReloadPage();
        }

        /// <summary>
        /// Clears the nodes, disables reload, closes the resource panel and removes any model
        /// highlight. Any error is shown in a dialog. Both fill methods come here when no assembly
        /// document is open.
        /// </summary>
        private void CloseAssemblyTree()
        {
            try
            {
                treeViewAsm.BeginUpdate();
                treeViewAsm.Nodes.Clear();
                treeViewAsm.EndUpdate();
                // Reload stays disabled until a fill reaches its finally block, which enables it
                // again.
                btnReloadAsm.Enabled = false;

                resPanelOpen = false;
                UpdatePageUI();

                Main.ClearHighlight();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }


        // After Traverse children tree nodes
        void FillAssemblyTree()
        {
            // A checked tsbMode means tree mode and an unchecked one means flat list mode.
            // toolStripTreeMode_Click flips it and calls this method again. In both modes
            // UpdateAllModelInfo runs after the fill, once the CHECK tags have been cleared.
            if (tsbMode.Checked)
            {
                FillAssemblyTree_TreeMode();
            }
            else
            {
                FillAssemblyTree_ListMode();
            }

            // After generate components model, update Icon, IsChecked, IsSick, // Avoid mark sick for missing locations (Isreferenced) 
            ModelInfoUtil.UpdateAllModelInfo(Main, Main.Data);
        }

        /// <summary>
        /// Flat mode builds one top-level node per stored model. It walks Main.Data.Models instead
        /// of the assembly structure, so components that were never stored do not appear until they
        /// are picked or added.
        /// </summary>
        private void FillAssemblyTree_ListMode()
        {
            try
            {
                Main.CursorWait();

                // Returning here still runs the finally block, so reload is enabled again and the
                // CHECK tags are cleared even though no tree was built.
                if (Main.AsmDoc == null) { CloseAssemblyTree(); return; }
                // Refreshes every model's file and IsSick state first, so the flags read in the
                // loop below are current.
                ModelsSanityCheck();

                // Mark all models to be checked
                MarkAllModelsToCheck(true);

                treeViewAsm.BeginUpdate();
                treeViewAsm.Nodes.Clear();

                List<ModelInfo> OrphanModels = new List<ModelInfo>();
                // Orphans are gathered in a list and removed after the loop. Removing entries from
                // Main.Data.Models while enumerating its Values would throw.
                foreach (ModelInfo mdl in Main.Data.Models.Values)
                {
                    // Models flagged Duplicated get no node and are never treated as orphans.
                    if (mdl.Duplicated) // avoid duplicated models
                        continue;

                    Object refObj = null;
                    try
                    {
                        // A failure to resolve the key marks the model sick and leaves refObj
                        // null. Such a model is then kept only through the rules-or-selected
                        // branch below, built from its stored data.
                        refObj = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(Main.KeyContext, mdl.Refkey);
                    }
                    // FileNotFound excpetion need to be handled to proceed below operations
                    catch (System.UnauthorizedAccessException) // "ReadOnly" msg
                    {
                        mdl.IsSick = true; // hack: force to continue with sick check, then IsFileMissing should be checked also.
                    }
                    catch (Exception)
                    {
                        mdl.IsSick = true; // hack: force to continue with sick check, then IsFileMissing should be checked also.
                    }

                    OccurrenceInfo occInfo = null;
                    // There are four cases. A resolved but sick reference is shown from the stored
                    // ModelInfo. A healthy one is shown from the live object. An unresolved one is
                    // kept from stored data only if rules refer to it or it is selected. Anything
                    // else becomes an orphan. For example, an unselected part without rules whose
                    // occurrence was deleted gets no node and leaves the data after the loop.
                    if (refObj != null)
                    {
                        if (mdl.IsSick)
                        {
                            occInfo = new OccurrenceInfo(mdl); // Solution for unfamiliar error: Occurrence is suppressed
                        }
                        else
                        {
                            occInfo = new OccurrenceInfo(refObj);
                        }
                    }
                    else if (DataModelExt.IsModelWithRules(Main.Data, mdl.Refkey) || mdl.Selected) // Important for preserving the missing file components
                    {
                        occInfo = new OccurrenceInfo(mdl); // Missing model in reopened assembly, Or cannot find with a key and exist in data or selected.
                    }
                    else
                    {
                        // Not exist and not in current data model - mark to be checked-this-session for removing
                        OrphanModels.Add(mdl);
                        continue;
                    }

                    // In list mode the check box simply copies the stored selection.
                    TreeNode tn = CreateNodeTree(occInfo);
                    tn.Checked = mdl.Selected;
                    treeViewAsm.Nodes.Add(tn);
                }
                // Each orphan is removed by its Refkey once enumeration has finished.
                OrphanModels.ForEach(mdl => Main.Data.Models.Remove(mdl.Refkey));

                // Draft models still tagged CHECK are shown as top-level nodes. List mode runs
                // only this draft check, not CheckOrphanAndSickComponents.
                CheckOrphanAndSickDrawings();
            }
            catch(Exception ex )
            {
                UIUtil.ShowExceptionDialog(this, ex);
                return;
            }
            finally
            {
                // This block runs on success, on the early return and after an error. The tree is
                // redrawn, the cursor restored and the CHECK tags cleared, so they cannot carry
                // over into the next fill.
                btnReloadAsm.Enabled = true;
                treeViewAsm.EndUpdate();
                treeViewAsm.Refresh();
                Main.CursorNormal();

                // Unmark all models to be checked
                MarkAllModelsToCheck(false);
            }
        }

        /// <summary>
        /// Used in list mode to add a node for a picked key that has none yet. It returns null and
        /// adds nothing when the key does not resolve to an object in the assembly.
        /// </summary>
        TreeNode AddTreeNode_List(String refKey)
        {
            object refObj = SolidEdgeUtil.GetAsmOrOccOrSuboccFromBase64Key(Main.KeyContext, refKey);
            if (refObj == null)
                return null;

            OccurrenceInfo occInfo = new OccurrenceInfo(refObj);
            TreeNode tn = CreateNodeTree(occInfo);
            treeViewAsm.Nodes.Add(tn);
            return tn;
        }

        /// <summary>
        /// Re-resolves every stored model and draft model through ModelCheck, which updates their
        /// file and IsSick state. Returns true if at least one of them is missing or sick.
        /// </summary>
        bool ModelsSanityCheck()
        {
            bool anyUnresolved = false;
            foreach (ModelInfo mdl in Main.Data.Models.Values)
            {
                if (!ModelCheck(mdl, Main.AsmPath))
                    anyUnresolved = true;
            }
            foreach (ModelInfo mdl in Main.Data.DraftModels)
            {
                if (!ModelCheck(mdl, Main.AsmPath))
                    anyUnresolved = true;
            }
            return anyUnresolved;
        }

        /// <summary>
        /// Tree mode rebuilds the node hierarchy from the live occurrences of Main.AsmDoc, with the
        /// main assembly as the single root.
        /// </summary>
        private void FillAssemblyTree_TreeMode()
        {
            try
            {
                Main.CursorWait();

                if (Main.AsmDoc == null) { CloseAssemblyTree(); return; }
                ModelsSanityCheck();

                // Mark all models to be checked
                MarkAllModelsToCheck(true);

                // Reset main model tree, will be regenerate
                if (DataModelExt.ModelExist(Main.Data, "$MAINASMKEY$"))
                    DataModelExt.GetModelByKey(Main.Data, "$MAINASMKEY$").Tag = null;

                // Recollect tree and occurrences model, ignore current tag content
                OccurrenceInfo rootOccInfo = SolidEdgeUtil.CollectOccurrences(Main.AsmDoc, null);

                // The main assembly's stored model has its Tag cleared just above. The root node
                // is built directly in AddTreeNodes, not through CreateNodeTree, so nothing else
                // would clear that tag, and the main model would then look like an orphan.
                treeViewAsm.BeginUpdate();
                treeViewAsm.Nodes.Clear();

                // Recursive - will start with a null parent container
                AddTreeNodes(null, rootOccInfo);

                // Expand 1st Level
                if (treeViewAsm.Nodes.Count > 0)
                    treeViewAsm.Nodes[0].Expand();

                // Check main assembly update - refresh
                CheckOrphanAndSickComponents();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
                return;
            }
            finally
            {
                // As in list mode, the CHECK tags are cleared only here.
                // CheckOrphanAndSickComponents has already read them inside the try block.
                btnReloadAsm.Enabled = true;
                treeViewAsm.EndUpdate();
                treeViewAsm.Refresh();
                Main.CursorNormal();

                // Unmark all models to be checked
                MarkAllModelsToCheck(false);
            }
        }

        /// <summary>
        /// Recursive builder. A null parent means occInfo is the main assembly, which becomes the
        /// bold root tagged "$MAINASMKEY$". Every other occurrence is built by CreateNodeTree and
        /// appended under parentNode, and then its children are visited depth first.
        /// </summary>
        void AddTreeNodes(TreeNode parentNode, OccurrenceInfo occInfo)
        {
            TreeNode tn = null;
            if (parentNode == null)
            {
                // Name and file are written back to the stored main-assembly model below, so the
                // data follows a renamed or moved assembly.
                String name = occInfo.Name;
                String file = occInfo.FileName;

                tn = treeViewAsm.Nodes.Add(name);
                tn.ImageKey = "ASM";
                tn.Tag = "$MAINASMKEY$";
                tn.NodeFont = new Font(this.Font, FontStyle.Bold);
                tn.ContextMenuStrip = ctxMenuModels;

                // Need to get - main assembly ModelInfo from data, using key
                // NOTE: below modelinfo may be wronge, Could find the wrong IsSick file if using model key. 
                // - The file key is a reference key which is not changed even though a legal file is provided
                ModelInfo mdlInfo = DataModelExt.GetModelByKey(Main.Data, "$MAINASMKEY$");
                // A null here means the main assembly has not been stored yet. The root then stays
                // unchecked until the user checks it, and treeView1_AfterCheck creates the model
                // from Main.AsmDoc.
                if (mdlInfo != null)
                {
                    // Open existent assembly, load exsitent ModelInfo from data
                    tn.Checked = mdlInfo.Selected;
                    DataModelExt.SetModelName(mdlInfo, name);
                    DataModelExt.SetModelFile(mdlInfo, file);
                    DataModelExt.SetModelType(mdlInfo, ModelInfo.EModelType.assembly);
                }

                // Possible Drawing model
                foreach (TreeNode tnDraft in CreateDraftNodesIfExist(occInfo))
                {
                    // Drafts found beside the main assembly become children of the root. A checked
                    // draft expands the root so it can be seen.
                    if (tnDraft != null)
                    {
                        tn.Nodes.Add(tnDraft);
                        if (tnDraft.Checked)
                            tn.Expand();
                    }
                }
            }
            else
            {
                tn = CreateNodeTree(occInfo);
                parentNode.Nodes.Add(tn);
                // EnsureVisible expands the ancestors, so a selected component deep in the
                // hierarchy is shown.
                if (tn.Checked)
                    tn.EnsureVisible();
            }

            // Children are added after their parent node exists, because AddTreeNodes appends each
            // child under the node built here.
            if (occInfo.Children.Any())
            {
                foreach (OccurrenceInfo child in occInfo.Children)
                {
                    AddTreeNodes(tn, child);
                }
            }
        }

        /// <summary>
        /// Builds one node for an occurrence. Its Tag holds the model key, which every handler in
        /// this page casts back to string. The matching stored ModelInfo is refreshed and its Tag
        /// cleared, which marks the model as seen for the orphan check that follows a fill.
        /// </summary>
        TreeNode CreateNodeTree(OccurrenceInfo occInfo)
        {
            TreeNode tn = new TreeNode()
            {
                Text = occInfo.Name,
                // NOTE TN.tag here store modelKey instead of occurrenceKey
                Tag = occInfo.ModelKey
            };

            // Occurrences flagged as the main assembly get a bold font, matching the root node in
            // tree mode.
            if (occInfo.IsMainAssembly)
            {
                tn.NodeFont = new Font(this.Font, FontStyle.Bold);
            }

            // A missing file takes priority over sickness. A missing file gets an orange-red
            // background and the MISSINGFILE icon. A sick occurrence gets a pale violet-red
            // background with the normal CHECK icon. A blank name is replaced by the file name, so
            // C:\p\Bracket.par is shown as Bracket.par.
            if (occInfo.FileMissing)
            {
                tn.EnsureVisible(); // Trying to find missing items
                tn.BackColor = Color.OrangeRed;
                tn.ToolTipText = CommonStrings.Missing_File; //  "Missing or unresolvable file"
                if (string.IsNullOrWhiteSpace(tn.Text) && occInfo.FileName != null)
                    tn.Text = Path.GetFileName(occInfo.FileName);
                tn.ImageKey = "MISSINGFILE";
                tn.SelectedImageKey = tn.ImageKey;
            }
            else if (occInfo.IsSick)
            {
                tn.EnsureVisible(); // Trying to find sick items
                tn.BackColor = Color.PaleVioletRed;
                tn.ToolTipText = LanguageManager.LNG("ucPageAssembly_sick_occurrence", "Sick/suppressed/invisible occurrence");
                if (string.IsNullOrWhiteSpace(tn.Text) && occInfo.FileName != null)
                    tn.Text = Path.GetFileName(occInfo.FileName);
                tn.ImageKey = "CHECK"; // Display as usual and mark different background and tool tip text
                tn.SelectedImageKey = tn.ImageKey;
            }
            else
            {
                // A healthy occurrence takes its icon from its model type.
                tn.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(occInfo.ModelType);
                tn.SelectedImageKey = tn.ImageKey;
            }

            // Mark model to be checked
            ModelInfo model = DataModelExt.GetModelByKey(Main.Data, occInfo.ModelKey);
            // Only models already in the data are refreshed and pre-checked. An occurrence without
            // a stored model gets an unchecked node, and its model is created only when the user
            // checks it.
            if (model != null)
            {
                DataModelExt.SetModelName(model, occInfo.Name);
                DataModelExt.SetModelFile(model, occInfo.FileName);
                DataModelExt.SetModelType(model, occInfo.ModelType);
                DataModelExt.UpdateRelativePath(model, Main.AsmPath);

                if (model.Selected)
                {
                    tn.Checked = true;
                }

                // Clearing the Tag marks this model as found in the current assembly.
                // MarkAllModelsToCheck set it to "CHECK" before the fill.
                model.Tag = null;
            }

            // Possible Drawing model
            foreach (TreeNode tnDraft in CreateDraftNodesIfExist(occInfo))
            {
                // A component's drafts become its children, and the component is expanded when one
                // of them is checked.
                if (tnDraft != null)
                {
                    tn.Nodes.Add(tnDraft);
                    if (tnDraft.Checked)
                        tn.Expand();
                }
            }
            return tn;
        }

        /// <summary>
        /// Looks for drawings beside a model file. It finds a draft with the same base name, drafts
        /// matched by a "_*" wildcard through Directory.GetFiles, and, for family assemblies, one
        /// draft per member. It returns an empty list when occInfo is null or its file name is
        /// empty. Each file found becomes one node from CreateDraftNodeTreeByFile.
        /// </summary>
        List<TreeNode> CreateDraftNodesIfExist(OccurrenceInfo occInfo)
        {
            List<TreeNode> DraftNodes = new List<TreeNode>();
            List<string> allDraftFiles = new List<string>();
            if (occInfo == null)
                return DraftNodes;

            string mdlFile = PathUtil.StripFamilyName(StringExtensions.StripNonPrintableCharacters(occInfo.FileName));
            if (String.IsNullOrEmpty(mdlFile))  // Preserve missing file components that cannot find paths, Stop processing
                return DraftNodes;

            // Detect same path same file name draft
            string sameDraftFile = PathUtil.ChangeExt(mdlFile, "dft");
            // The same-name draft is added only when the file exists on disk.
            if (File.Exists(sameDraftFile))
            {
                allDraftFiles.Add(sameDraftFile);
            }

            // Detect xxxx_yyy formatted draft
            string dftPattern = PathUtil.ChangeExt(PathUtil.AppendFileBaseSuffix(mdlFile, "_*"), "dft");
            // The pattern is split into a folder and a file-name pattern, because
            // Directory.GetFiles takes the wildcard separately from the directory.
            string dftPath = Path.GetDirectoryName(dftPattern);
            string dftName = Path.GetFileName(dftPattern);
            // A missing folder makes GetFiles throw. That case, and any other error, just yields
            // no wildcard matches.
            try
            {
                String[] draftFiles = Directory.GetFiles(dftPath, dftName);
                allDraftFiles.AddRange(draftFiles);
            }
            catch { } // suppress dir not exist exception

            // Detect occurrence draft
            switch (occInfo.ModelType)
            {
                // Only assemblies, parts and family assemblies keep their drafts. Any other type,
                // part_alt included, hits the default branch, which returns an empty list and
                // drops the files found so far.
                case ModelInfo.EModelType.assembly:
                case ModelInfo.EModelType.part:
                    break;
                case ModelInfo.EModelType.assembly_fam:
                    // Detect xxxx_member_yyy formatted draft
                    try
                    {
                        // For each family member two names are tried. The one with "!" before the
                        // member comes first, and the one with "_" is tried only when the first
                        // does not exist, so at most one draft per member is added. If reading the
                        // members fails, only the drafts found earlier are kept.
                        List<String> foaMembers = SolidEdgeUtil.GetFOAMembersByFile(mdlFile);
                        foreach (String member in foaMembers)
                        {
                            string memberDftPattern = PathUtil.ChangeExt(PathUtil.AppendFileBaseSuffix(mdlFile, "!" + member), "dft");
                            if (File.Exists(memberDftPattern))
                            {
                                allDraftFiles.Add(memberDftPattern);
                            }
                            else
                            {
                                // Accommodating FOAM member xxx_001_part name issue - select the trimmed name.
                                memberDftPattern = PathUtil.ChangeExt(PathUtil.AppendFileBaseSuffix(mdlFile, "_" + member), "dft");
                                if (File.Exists(memberDftPattern))
                                {
                                    allDraftFiles.Add(memberDftPattern);
                                }
                            }
                        }
                    }
                    catch { } // Ignore search problem
                    break;
                default:
                    return DraftNodes;
            }

            // Create draft TreeNodes
            foreach (string dfn in allDraftFiles)
            {
                // CreateDraftNodeTreeByFile returns a node in both of its branches, checked when a
                // stored, selected draft matches the file.
                TreeNode tnDraft = CreateDraftNodeTreeByFile(dfn, occInfo);
                DraftNodes.Add(tnDraft);
            }
            return DraftNodes;
        }

        /// <summary>
        /// Builds the node for one draft file and tags it "$DRAFTFILEKEY$", so handlers identify it
        /// by its text rather than by a key. The stored draft is found by file name or, failing
        /// that, by the owning model's key and the file name. When found, its name and path are
        /// refreshed, its selection is copied to the check box, and its Tag is cleared so
        /// CheckOrphanAndSickDrawings does not list it again.
        /// </summary>
        TreeNode CreateDraftNodeTreeByFile(string DraftFile, OccurrenceInfo occInfo)
        {
            string name = Path.GetFileName(DraftFile);
            TreeNode tnDraft = new TreeNode()
            {
                Text = name,
                Tag = "$DRAFTFILEKEY$"
            };
            tnDraft.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(ModelInfo.EModelType.drawing);
            tnDraft.SelectedImageKey = tnDraft.ImageKey;

            ModelInfo dftInfo = DataModelExt.GetDraftModelByFile(Main.Data, name);
            // The lookup by model key accepts drafts stored before drafts were identified by file
            // name.
            if (dftInfo == null)
            {
                dftInfo = DataModelExt.GetDraftModelByKey(Main.Data, occInfo.ModelKey, name); // compatible to legacy draft
            }
            if (dftInfo != null)
            {
                // Name gets the base name from PathUtil.GetFileBase, and File the full path found
                // on disk.
                dftInfo.Name = PathUtil.GetFileBase(DraftFile);
                dftInfo.File = DraftFile;
                if (dftInfo.Selected)
                    tnDraft.Checked = true;
                dftInfo.Tag = null;
                return tnDraft;
            }
            else
            {
                return tnDraft;
            }
        }

        /// <summary>
        /// Builds an unchecked draft node from stored data only. It is used for drafts not found on
        /// disk and for drawings just added. It returns null for a null model or any model that is
        /// not a drawing.
        /// </summary>
        TreeNode CreateDraftNode(ModelInfo dftmodel)
        {
            if (dftmodel == null) return null;
            if (dftmodel.Type != ModelInfo.EModelType.drawing) return null;

            TreeNode tnDraft = new TreeNode()
            {
                Text = dftmodel.Name,
                Tag = "$DRAFTFILEKEY$"
            };
            tnDraft.ImageKey = ModelInfoUtil.GetIconKeyFromModelType(ModelInfo.EModelType.drawing);
            tnDraft.SelectedImageKey = tnDraft.ImageKey;
            return tnDraft;
        }

        /// <summary>
        /// Tags every selected model and every draft model with "CHECK", or clears those tags. The
        /// fills set the tags before building nodes and clear them in their finally blocks. In
        /// between, node creation clears the tag of each model it meets, so a tag left standing
        /// marks a model not found in the assembly. Unselected models are not tagged, so they never
        /// count as orphans.
        /// </summary>
        void MarkAllModelsToCheck(bool check)
        {
            if (check)
            {
                // SelectedModels is read again on clearing, so a model that changes selection
                // during the fill may keep or miss its tag.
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
        /// Runs after a tree-mode fill. Take a selected model whose occurrence was deleted: it
        /// keeps its "CHECK" tag. If rules refer to it and an unchecked node with the same text
        /// exists, that node takes over its key and is checked. Otherwise it goes to the deletion
        /// pass. There it is dropped if it has no actions, or else re-checked and, when missing or
        /// sick, re-added under the root.
        /// </summary>
        void CheckOrphanAndSickComponents()
        {
            try
            {
                // The filter keeps a selected model when its Tag is set, it is sick, or its file
                // is missing. A model met during the fill (Tag null), healthy and present, is left
                // out. For each model kept, the extended key and the name are copied into a tuple.
                List<Tuple<string, string> > orphanModelInfo = 
                    DataModelExt.SelectedModels(Main.Data)
                    .Where( mdl => !(string.IsNullOrEmpty(mdl.Tag) && !mdl.IsSick) || mdl.IsFileMissing ) // Fix tag modification bug if not marked tobe checked
                    .Select( mdl => new Tuple<string, string>(DataModelExt.ExtendedRefKey(mdl), mdl.Name) )
                    .ToList(); // Orphan entry does not exist in new occurence tree, mdl.Tag == null


                // The tree is flattened only once, and only when an orphan with rules needs a name
                // match.
                IEnumerable<TreeNode> allnodes = null;

                List<string> orphansDeleted = new List<string>();
                List<string> orphansChecked = new List<string>();
                foreach(Tuple<string, string> mdlInfo in orphanModelInfo)
                {
                    string orphanKey = mdlInfo.Item1;
                    string mdlName = mdlInfo.Item2;

                    // Check if it belongs to a rule user case 1 - Model with Rules remains in tree if not any occurrence any more - programming criterion
                    if (DataModelExt.IsModelWithRules(Main.Data, orphanKey))
                    {
                        // Search if model with this key exist in right position - user criterion
                        if (allnodes == null)
                            allnodes = UIUtil.FlattenTree(treeViewAsm); // Lazy-init the array
                        // The match is on node text equal to the stored name, so the first node
                        // showing the same name takes over the orphan's key.
                        TreeNode matchedTreeNode = allnodes.FirstOrDefault(tn => tn.Text == mdlName);
                        if (matchedTreeNode != null && !matchedTreeNode.Checked) // a new model
                        {
                            // Setting Checked on a node in the tree raises treeView1_AfterCheck,
                            // so the retagged node stores the orphan's key as selected. The node
                            // must be retagged first, or the old key would be used.
                            matchedTreeNode.Tag = orphanKey;
                            matchedTreeNode.Checked = true; // Restore case 1 - Model with Rules remains in tree even it is a missing model
                            orphansChecked.Add(mdlName);
                        }
                        else
                        {
                            orphansDeleted.Add(orphanKey); // user disregarded moved model, remove from data as well.
                        }
                    }
                    else
                    {
                        orphansDeleted.Add(orphanKey); // Remove from data as well. Will be removed anyway when performing sanity cleanning 
                    }
                }

                // Remove orphans from tree-independent data
                orphansDeleted.ForEach(mdlKey => 
                {
                    // Models already gone from the data, and the main assembly, are skipped.
                    ModelInfo model = DataModelExt.GetModelByKey(Main.Data, mdlKey);
                    if (model == null) return;
                    if (DataModelExt.IsMainAssemblyRefKey(model)) return;

                    // A model with no actions is removed outright. One with actions is checked
                    // again, and it gets a node only if it is still missing or sick.
                    if (model.ModelActions.Count == 0)
                    {
                        // Model with no rule should be remove from data, since model deleted in treeview. If No other occurences share this model key, an orphan model left.
                        DataModelExt.RemoveModel(Main.Data, model, false); 
                    }
                    else
                    {
                        // Rule left models should be kept after occurences disappear in the tree. Could be lost files, or new occurence added
                        // Repair lost files - Rescan model content of missing file
                        ModelCheck(model, Main.AsmPath);

                        // Add to tree for rule lefting items, "regardless" missing or sick - user criterion
                        if (model.IsFileMissing || model.IsSick)
                        {
                            OccurrenceInfo occInfo = new OccurrenceInfo(model); // User case 2 - Show all rule-curried model as before + lost new occurences 
                            // Re-added nodes go under the first top-level node, which in tree mode
                            // is the main assembly root.
                            AddTreeNodes(treeViewAsm.Nodes[0], occInfo);
                        }
                        // Else, disregard all orphans occurence
                    }
                });


                // The draft check runs as the last step of the tree-mode orphan handling, inside
                // this try block.
                CheckOrphanAndSickDrawings();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        // User Orphan Drawing mgmt - programming criterion: Only drawings which exist in folder or originally in data are processed
        // Redraw missing drawing. Redisplay orphan drawings.
        // Criterion: Whenever sanity cleanning and checkorphans performed while main asm active, tag="CHECK" applied - meaning that the draft file is currently in folder
        void CheckOrphanAndSickDrawings()
        {
            // Draft models still tagged "CHECK" were not matched to a file during the fill. Each
            // one is shown as a top-level node with its stored check state and the orphan tooltip.
            // Then a second pass removes from Main.Data.DraftModels those that are unselected or
            // have no actions, while their nodes stay visible until the next fill.
            List<ModelInfo> DetachedDraftModels = new List<ModelInfo>();

            // Include missing drawing
            Main.Data.DraftModels.Where( dm => dm.Tag == "CHECK") // Currently assembly
                .ToList()
                .ForEach(dm =>
                {
                    // A draft counts as detached when it is unselected or carries no actions.
                    // Either one is enough.
                    if (!dm.Selected || dm.ModelActions.Count == 0)
                        DetachedDraftModels.Add(dm); // Remove the orphan/detached drawing

                    // Add the orphan/detached/missing draft node for user to choose what to deal with it
                    TreeNode tnDraft = CreateDraftNode(dm);
                    if (tnDraft != null)
                    {
                        // Red text marks drafts that do not belong to the main assembly, and every
                        // draft whose file is missing.
                        if (!DataModelExt.IsMainAssemblyDrawing(dm))
                            tnDraft.ForeColor = Color.Red;

                        tnDraft.Checked = dm.Selected;
                        tnDraft.ToolTipText =  LanguageManager.LNG("ucPageAssembly_orphan_drawing",  "Orphan drawing model with rules");
                        treeViewAsm.Nodes.Add(tnDraft);
                        if (dm.IsFileMissing)
                            tnDraft.ForeColor = Color.Red;
                    }
                });

            // Removal runs after the loop, over the collected list, so every tagged draft has been
            // shown before any of them leaves the data.
            DetachedDraftModels.ForEach(dm =>
            {
                Main.Data.DraftModels.Remove(dm); // remove regardless of selected state
            });
        }

        /// <summary>
        /// Adds a model picked in Solid Edge by checking its node, and treeView1_AfterCheck then
        /// stores the model as selected. In tree mode every node with this key is checked, since
        /// several nodes may carry the same model key. In list mode the first match is used, and a
        /// node is created when none exists.
        /// </summary>
        void AddSelectedModelByKey(String refKey)
        {
            try
            {
                if (tsbMode.Checked)
                {
                    UIUtil.FlattenTree(treeViewAsm.Nodes)
                        .Where(x => (String)x.Tag == refKey)
                        .ToList().ForEach(y =>
                        {
                            y.Checked = true;
                            treeViewAsm.SelectedNode = y;
                            y.EnsureVisible();
                            treeViewAsm.Focus();
                        });
                }
                else // List mode
                {
                    TreeNode tn = UIUtil.FlattenTree(treeViewAsm.Nodes)
                        .Where(x => (String)x.Tag == refKey)
                        .FirstOrDefault();
                    // List mode shows only stored models, so a newly picked model may have no node
                    // yet.
                    if (tn == null)
                    {
                        // Generate new tree representative of tn, if not found
                        tn = this.AddTreeNode_List(refKey);
                    }
                    if (tn != null)
                    {
                        tn.Checked = true;
                        treeViewAsm.SelectedNode = tn;
                        tn.EnsureVisible();
                        treeViewAsm.Focus();
                    }
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Refreshes the model's file state through CheckAndResolveFile, then decides whether it is
        /// sick. A drawing is judged by whether its file is present. Any other model is marked sick
        /// unless its reference key still resolves in Main.KeyContext. Returns true only for a
        /// model that is present and healthy.
        /// </summary>
        bool ModelCheck(ModelInfo model, string AsmPath)
        {
            DataModelExt.CheckAndResolveFile(model, AsmPath);

            // Skip drawings, which are obtained from KeyContext
            if (model.Type == ModelInfo.EModelType.drawing)
            {
                return !model.IsFileMissing;
            }

            // Wait for setting model by model components list.
            model.IsSick = true;
            // IsSick is set to true first and cleared only on a valid key, so a model with an
            // invalid key ends up marked sick.
            if (SolidEdgeUtil.IsBase64RefKeyValid(Main.KeyContext, model.Refkey))
            {
                model.IsSick = false;
            }

            return !model.IsFileMissing && !model.IsSick;
        }

        /// <summary>
        /// Deselects the node, removes the highlight, stops mouse picking and refreshes the
        /// toolbar. With no node selected, the child-selection buttons are disabled.
        /// </summary>
        private void ClearTreeSelection()
        {
            treeViewAsm.SelectedNode = null;
            Main.ClearHighlight();
            EndMousePick();
            UpdatePageUI();
        }

        /// <summary>
        /// Selecting a node ends mouse picking and highlights the model behind its key, while a
        /// null node clears everything. Setting SelectedNode here raises AfterSelect with an
        /// Unknown action, which treeView1_AfterSelect ignores, so the call does not recurse.
        /// </summary>
        private void SelectTreeNode(TreeNode tn)
        {
            try
            {
                EndMousePick();

                if (tn == null)
                {
                    ClearTreeSelection();
                    return;
                }
                // This also runs for search results and right clicks, which do not go through
                // treeView1_AfterSelect.
                treeViewAsm.SelectedNode = tn;
                if (tn.Tag != null)
                    Main.Highlight((String)tn.Tag, true);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void treeView1_AfterSelect(object sender, TreeViewEventArgs e)
        {
            try
            {
                // Skips selections made in code, as in SelectTreeNode, and nodes for missing files
                // or drafts, which have no model key to highlight.
                if (e.Action == TreeViewAction.Unknown)
                    return;

                if (e.Node == null)
                    return;
                if (e.Node.Tag != null)
                {
                    string key = (string)e.Node.Tag;
                    if (key == "$MISSINGFILEKEY$")
                        return;
                    if (key == "$DRAFTFILEKEY$")
                        return;
                }
                SelectTreeNode(e.Node);
                UpdatePageUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        // Mouse down event occurs before others (i.e. click event) - deselect nodes in advance
        private void treeView1_MouseDown(object sender, MouseEventArgs e)
        {
            try
            {
                TreeViewHitTestInfo hitTestInfo = treeViewAsm.HitTest(e.Location);
                // A click on empty space or to the right of a label clears the selection. A
                // context menu opened afterwards then finds no node and cancels itself.
                if (hitTestInfo.Node == null || hitTestInfo.Location == TreeViewHitTestLocations.RightOfLabel)
                {
                    ClearTreeSelection();
                    return;
                }
                if (hitTestInfo.Node != null && hitTestInfo.Node.Tag != null)    // no tn tag then root node click with error null exception
                {
                    // A right click selects the node first, because CtxMenuModels_Opening and the
                    // menu handlers act on treeViewAsm.SelectedNode.
                    if (e.Button == MouseButtons.Right)
                        SelectTreeNode(hitTestInfo.Node);

                    string key = (string)hitTestInfo.Node.Tag;
                    if (key == "$MISSINGFILEKEY$")
                    {
                        ClearTreeSelection();
                    }
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        // The key $MISSINGFILEKEY$ represent missing components - only allow draft nodes
        private void treeView1_BeforeCheck(object sender, TreeViewCancelEventArgs e)
        {
            try
            {
                // Only nodes tagged "$MISSINGFILEKEY$" have their check cancelled. Nodes without a
                // tag, drafts and all model nodes can be checked. If an error occurs, the check
                // goes through.
                if (e.Node == null || e.Node.Tag == null)
                    return;

                string modelKey = (string)e.Node.Tag;
                if (String.IsNullOrEmpty(modelKey))
                    return;

                if (modelKey == "$MISSINGFILEKEY$")
                {
                    e.Cancel = true;
                    return;
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// Turns a check-box change into data changes, both for user clicks and for code that sets
        /// Checked. For a draft node, a draft ModelInfo is created or updated from the parent's
        /// model and the node text. For other nodes, a ModelInfo is created on first check, then
        /// the selected state is stored and the wizard steps are re-evaluated.
        /// </summary>
        private void treeView1_AfterCheck(object sender, TreeViewEventArgs e)
        {
            try
            {
                if (e.Node == null || e.Node.Tag == null)
                    return;

                string modelKey = (string)e.Node.Tag;
                if (String.IsNullOrEmpty(modelKey))
                    return;

                if (modelKey == "$MISSINGFILEKEY$")
                    return;

                // $DRAFTFILEKEY$ should be created and appended to $parent$.DraftModels
                if (modelKey == "$DRAFTFILEKEY$") // Fake key but shows the draft node
                {
                    // Get Main Model Info
                    ModelInfo mdlInfo = null;
                    // A top-level draft, as added by CheckOrphanAndSickDrawings, has no parent,
                    // and its draft is then built with a null model.
                    if (e.Node.Parent != null)
                    {
                        string parentKey = (string)e.Node.Parent.Tag;
                        mdlInfo = DataModelExt.GetModelByKey(Main.Data, parentKey);
                    }
                    ModelInfo draftModel = ModelInfoUtil.CreateDraftModelInfoFromFile(Main.AsmPath, mdlInfo, e.Node.Text);

                    // Mark draft selected
                    draftModel.Selected = e.Node.Checked;
                    // The draft's selection follows the box both ways: unchecking stores it as
                    // unselected rather than removing it.
                    DataModelExt.AddOrUpdateDraftModel(Main.Data, draftModel, true);

                    // Propagate checked status to the parent node
                    if (e.Node.Checked && e.Node.Parent != null)
                    {
                        // Checking a draft also checks its parent, which raises this handler again
                        // for the parent and stores that model as selected.
                        if (!e.Node.Parent.Checked)
                            e.Node.Parent.Checked = true;
                    }
                    return;
                }

                // A model is created only when the key is not stored yet. If the occurrence cannot
                // be turned into a model, the result is null and nothing is added.
                if (!DataModelExt.ModelExist(Main.Data, modelKey))
                {
                    if (modelKey == "$MAINASMKEY$")
                    {
                        ModelInfo model = ModelInfoUtil.CreateModelInfoFromAssembly(modelKey, Main.AsmDoc);
                        if (model != null)
                            DataModelExt.AddOrUpdateModel(Main.Data, model);
                    }
                    else
                    {
                        SolidEdge.Assembly.Interop.Occurrence occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, modelKey);
                        ModelInfo model = ModelInfoUtil.CreateModelInfoFromOccurrence(modelKey, occ);
                        if (model != null)
                            DataModelExt.AddOrUpdateModel(Main.Data, model);
                    }
                }

                // Update main model or occurrence selected status as well as draft models
                DataModelExt.SetModelSelected(Main.Data, modelKey, e.Node.Checked, true);

                // Lets the host re-evaluate the wizard steps once the model's selection has
                // changed.
                Main.UpdateStepsEnabled();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void treeView1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                // Delete removes the selected model from Main.Data.Models by the node's Tag, and
                // the node from the tree, once CanDeleteModelFromTree allows it.
                if (e.KeyCode == Keys.Delete && !tsbMode.Checked) // Delete model only in list mode
                {
                    TreeNode tn = treeViewAsm.SelectedNode;
                    if (tn == null)
                        return;

                    if (CanDeleteModelFromTree(tn))
                    {
                        Main.Data.Models.Remove((string)tn.Tag);
                        treeViewAsm.Nodes.Remove(tn);
                        ClearTreeSelection();
                        Main.UpdateStepsEnabled();
                    }
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        // Delete non rule nodes by default, delete after confirm
        bool CanDeleteModelFromTree(TreeNode node)
        {
            // Deletion is allowed without asking for missing-file nodes, nodes with no stored
            // model, and models without rules. A model with rules needs a Yes in the confirmation
            // dialog that names it.
            if (node == null)
                return false;

            string refKey = (string)node.Tag;
            if (refKey == "$MISSINGFILEKEY$")
                return true;

            ModelInfo model = null;
            // Draft nodes are looked up by their file name, because their Tag is the shared
            // "$DRAFTFILEKEY$".
            if (refKey == "$DRAFTFILEKEY$")
            {
                model = DataModelExt.GetDraftModelByFile(Main.Data, node.Text);
            }
            else
            {
                model = DataModelExt.GetModelByKey(Main.Data, (string)node.Tag);

            }
            if (model == null)
                return true;

            if (!DataModelExt.IsModelWithRules(Main.Data, model))
                return true;

            System.Windows.Forms.DialogResult rst = UIUtil.ShowYesNoConfirmDialog(this,
                string.Format(lng_delModelConfirm, model.Name),
                CommonStrings.Warning); //"Warning"
            if (rst == System.Windows.Forms.DialogResult.Yes)
            {
                return true;
            }

            return false;
        }

        /// <summary>
        /// Checks every node in the list FlattenTree returns for the selected node's children. The
        /// selected node itself is not changed. Each change runs treeView1_AfterCheck, so those
        /// models are stored as selected.
        /// </summary>
        private void ToolStripButtonSelectAll_Click(object sender, EventArgs e)
        {
            try
            {
                // Selected node and its all children
                TreeNode tn = treeViewAsm.SelectedNode;
                if (tn == null)
                    return;

                // The nodes are collected into a list before any box changes, because each change
                // runs the check handlers.
                List<TreeNode> children = UIUtil.FlattenTree(tn.Nodes).ToList();
                children.ForEach(n =>
                {
                    n.Checked = true;
                });
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// The counterpart of select-all: each node below the selected one is unchecked, and the
        /// check handlers mark those models as unselected.
        /// </summary>
        private void ToolStripButtonUnselectAll_Click(object sender, EventArgs e)
        {
            try
            {
                TreeNode tn = treeViewAsm.SelectedNode;
                if (tn == null)
                    return;

                List<TreeNode> children = UIUtil.FlattenTree(tn.Nodes).ToList();
                children.ForEach(n =>
                {
                    n.Checked = false;
                });
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Flips each child's box on its own, so in a mix of checked and unchecked children every
        /// box swaps state.
        /// </summary>
        private void ToolStripButtonToggleSel_Click(object sender, EventArgs e)
        {
            try
            {
                TreeNode tn = treeViewAsm.SelectedNode;
                if (tn == null)
                    return;

                List<TreeNode> children = UIUtil.FlattenTree(tn.Nodes).ToList();
                children.ForEach(n =>
                {
                    n.Checked = !n.Checked;
                });
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Stops mouse picking, flips the mode and rebuilds the tree. Stored selections carry over,
        /// because nodes take their check state from the data.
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
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Takes the models selected in Solid Edge and checks each one. AddSelectedModelByKey
        /// reports its own errors, so one bad key does not stop the others. Only a failure while
        /// reading the keys is caught here.
        /// </summary>
        private void toolStripAddSelected_Click(object sender, EventArgs e)
        {
            try
            {
                List<String> keys = SolidEdgeUtil.GetBase64RefKeysFromSelectedModels(Main.AsmDoc);
                foreach (String key in keys)
                {
                    AddSelectedModelByKey(key);
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Set while StartMousePick or EndMousePick run. During that time TsbMousePick_Click and
        /// TreeView1_KeyDown return at once.
        /// </summary>
        bool _lockEvents = false;
        /// <summary>
        /// The active picker, or null. At most one is held: StartMousePick disposes the old one
        /// before creating another, and EndMousePick sets this back to null.
        /// </summary>
        private MyMousePicker _picker;

        /// <summary>
        /// Adapts the picker base class to two callbacks. A mouse click passes the picked graphic
        /// object to the click action, and termination runs the terminate action after the base
        /// Terminate.
        /// </summary>
        private class MyMousePicker : SolidEdgePicker
        {
            private Action<object> _onMouseClick;
            private Action _onTerminate;

            public MyMousePicker(SolidEdge.Framework.Interop.Application app, Action<object> onMouseClick, Action onTerminate) : base(app)
            {
                _onMouseClick = onMouseClick;
                _onTerminate = onTerminate;
            }

            /// <summary>
            /// Only the graphic object reaches OnMouseClick. Button, modifier keys and coordinates
            /// are not passed on.
            /// </summary>
            public override void MouseClick(short sButton, short sShift, double dX, double dY, double dZ, object pWindowDispatch, int lKeyPointType, object pGraphicDispatch)
            {
                if (_onMouseClick != null)
                    _onMouseClick(pGraphicDispatch);
            }

            public override void Terminate()
            {
                base.Terminate();
                if (_onTerminate != null)
                    _onTerminate();
            }
        }

        /// <summary>
        /// A click with Ctrl held copies the page data to the clipboard instead of starting or
        /// stopping mouse picking.
        /// </summary>
        private void TsbMousePick_Click(object sender, EventArgs e)
        {
            if (_lockEvents)
                return;

            if (KeyboardUtil.IsCtrlPressed())
            {
                DataModelExt.CopyToClipboard(Main.Data);
            }
            else
            {
                tsbMousePick.Checked = !tsbMousePick.Checked;
                if (tsbMousePick.Checked)
                    StartMousePick();
                else
                    EndMousePick();
            }
        }


        // Call from panel directly
        public void DoSearchNext(string textSearch)
        {
            // Finds all tree nodes, then all list items, that match the text, and selects the
            // match after the current one, wrapping around. For example, with matches A and B in
            // the tree and C in the list: if B is selected, C comes next, and if C is selected, A
            // comes next. When nothing is selected, or the selection is not a match, the first
            // match is taken. With no match, both selections are cleared.
            if (String.IsNullOrEmpty(textSearch))
                return;

            // Determine current selected item
            TreeNode tnSel = treeViewAsm.SelectedNode;

            // ListView
            ListViewItem lvSel = (listViewFiles.SelectedItems.Count == 0) ? null : listViewFiles.SelectedItems[0];

            // A selected tree node wins over a selected list item when deciding where to continue.
            object itemSelected = (tnSel != null) ? tnSel : lvSel;

            // Search items in tree nodes and list items
            TreeNode[] found = UIUtil.FindInTree(treeViewAsm, textSearch);
            ListViewItem[] found2 = UIUtil.FindInListView(listViewFiles, textSearch);

            // Consolidate results
            List<object> found_all = new List<object>(found.Count() + found2.Count() + 1);
            found_all.AddRange(found);
            found_all.AddRange(found2);

            if (found_all.Count() == 0)
            {
                ClearTreeSelection();
                ClearFileSelection();
            }
            else
            {
                int foundCount = found_all.Count();
                if (itemSelected == null) // Nothing selected yet, choose the first
                {
                    SelectItemFound(found_all[0]);
                }
                else
                {
                    // The current item is matched by Equals against each result in order. The
                    // return below stops the search after the next item is selected.
                    for (int i = 0; i < foundCount; i++)
                    {
                        if (itemSelected.Equals(found_all[i]))
                        {
                            if (i < foundCount - 1) // not overflow yet
                            {
                                SelectItemFound(found_all[i + 1]);
                            }
                            else // overflow now, recycle
                            {
                                SelectItemFound(found_all[0]);
                            }
                            return; // break the search job
                        }
                    }
                    // nothing selected in current search set, choose the first
                    SelectItemFound(found_all[0]);
                }
            }
        }

        /// <summary>
        /// Selecting an item in one control clears the selection in the other, so only one
        /// selection guides the next search.
        /// </summary>
        void SelectItemFound(object item)
        {
            if (item is TreeNode)
            {
                ClearFileSelection(); // the latest selected comps will be cleared
                SelectTreeNode((TreeNode)item);
            }
            else if (item is ListViewItem)
            {
                ClearTreeSelection();
                SelectFileItem((ListViewItem)item);
            }
        }

        #endregion


        #region File resource UI panel

        /// <summary>
        /// Public entry that rebuilds the list after Main.Data.Resources has changed.
        /// </summary>
        public void UpdateResourceList()
        {
            FillResourceList();
        }

        /// <summary>
        /// Rebuilds the list from Main.Data.Resources. Each item shows the name with its size, and
        /// its Tag holds the FileResourceItem that every list handler casts back. Nothing is listed
        /// while Main or its data is null, such as before OnInit.
        /// </summary>
        private void FillResourceList()
        {
            try
            {
                listViewFiles.BeginUpdate();
                listViewFiles.Items.Clear();

                if (Main?.Data != null)
                {
                    Main.Data.Resources.ForEach(res =>
                    {
                        ListViewItem item = listViewFiles.Items.Add(DataModelExt.FileWithSize(res, false));
                        item.ImageIndex = Main.SystemImageList.GetIconIndex(res.Source);
                        item.Tag = res;
                    });
                }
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
        /// Opens the resource panel if it is closed, so the item can be seen, and then makes it the
        /// only selected item.
        /// </summary>
        private void SelectFileItem(ListViewItem lvItem)
        {
            if (lvItem == null)
            {
                ClearFileSelection();
                return;
            }

            // Open the resource panel to show the item
            if (!resPanelOpen)
            {
                resPanelOpen = true;
                UpdatePageUI();
            }

            lvItem.ListView.SelectedItems.Clear();
            lvItem.Selected = true;
        }

        /// <summary>
        /// Resources still referenced somewhere are kept and listed in one warning together with
        /// their users. The others are removed from the data. The list and panel are redrawn only
        /// when at least one was removed. Errors are only logged through SystemUtil.Debug.
        /// </summary>
        private void DeleteResources(IEnumerable<FileResourceItem> resources)
        {
            try
            {
                if (resources == null || resources.Count() == 0)
                    return;

                int deletedCount = 0;
                // Keyed by resource, so each resource appears once in the warning.
                Dictionary<FileResourceItem, string> usedResources = new Dictionary<FileResourceItem, string>();
                foreach (FileResourceItem res in resources)
                {
                    if (res == null)
                        break;

                    string usedBy;
                    if (DataModelExt.IsResourceInUse(Main.Data, res, out usedBy))
                    {
                        usedResources.Add(res, usedBy);
                    }
                    else
                    {
                        Main.Data.Resources.Remove(res);
                        deletedCount++;
                    }
                }

                if (deletedCount > 0)
                {
                    UpdateResourceList();
                    UpdatePageUI();
                }

                // Notify resources which cannot be deleted
                if (usedResources.Any())
                {
                    StringBuilder sb = new StringBuilder();
                    foreach (FileResourceItem res in usedResources.Keys)
                    {
                        string moniker = DataModelExt.FileMoniker(res);
                        string usedBy = usedResources[res];
                        string line = string.Format(CommonStrings.ResourceIsUsedBy, moniker, usedBy);
                        sb.AppendLine(line);
                    }
                    UIUtil.ShowWarningDialog(this, sb.ToString());
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("DeleteResources: ", ex);
            }
        }

        /// <summary>
        /// Embeds the given paths that are existing files and skips those over MaxResourceFileSize,
        /// which are reported together at the end. A 600,000-byte image exceeds 524,288 and is
        /// skipped. A file of exactly 524,288 bytes is accepted, because the test is strictly
        /// greater. A folder shows a warning each time one is met, and paths that are neither file
        /// nor folder are passed over.
        /// </summary>
        private void AddResources(IEnumerable<string> handles)
        {
            try
            {
                bool added = false;
                List<string> oversizedFiles = new List<string>();
                foreach (string handle in handles)
                {
                    if (File.Exists(handle))
                    {
                        FileInfo fi = new FileInfo(handle);
                        // Only the file's length on disk is compared, so the limit applies before
                        // anything is read or embedded.
                        if (fi.Length > MaxResourceFileSize)
                        {
                            oversizedFiles.Add(fi.Name);
                            continue;
                        }
                        DataModelExt.AddResourceFile(Main.Data, handle, true);
                        added = true;
                    }
                    else if (Directory.Exists(handle))
                    {
                        UIUtil.ShowWarningDialog(this, CommonStrings.Dirs_NotAllowed);
                    }
                }

                // The list is redrawn only when a file was embedded. The size warning follows
                // either way.
                if (added)
                {
                    UpdateResourceList();
                    UpdatePageUI();
                }

                // Notify files exceeding maximum size
                if (oversizedFiles.Any())
                {
                    StringBuilder sb = new StringBuilder();
                    string maxSize = UIUtil.FormatSize(MaxResourceFileSize);
                    foreach (string fileName in oversizedFiles)
                    {
                        string line = string.Format(CommonStrings.FileExceedMaxSize, fileName, maxSize);
                        sb.AppendLine(line);
                    }
                    UIUtil.ShowWarningDialog(this, sb.ToString());
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("AddResources: ", ex);
            }
        }

        /// <summary>
        /// Files dropped from Explorer go through AddResources with the same size limit. Errors are
        /// only logged.
        /// </summary>
        private void ListViewFiles_DragDrop(object sender, DragEventArgs e)
        {
            try
            {
                string[] files = (string[])e.Data.GetData(DataFormats.FileDrop, false);
                AddResources(files);
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("ListViewFiles_DragDrop:", ex);
            }
        }

        /// <summary>
        /// Only file drops get the copy effect. For any other data the effect is left as it is.
        /// </summary>
        private void ListViewFiles_DragEnter(object sender, DragEventArgs e)
        {
            if (e.Data.GetDataPresent(DataFormats.FileDrop))
            {
                e.Effect = DragDropEffects.Copy;
            }
        }

        // Drag embedded resources out as temporary files
        private void ListViewFiles_ItemDrag(object sender, ItemDragEventArgs e)
        {
            // Each selected resource is written under its own name into the temp folder, and the
            // files are dragged as a file list. DoDragDrop returns only when the drag ends, so the
            // temp files exist while the drop target reads them and are deleted right after, in
            // the finally block.
            try
            {
                if (listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0)
                    return;

                List<string> tempFiles = new List<string>();
                foreach (ListViewItem item in listViewFiles.SelectedItems)
                {
                    FileResourceItem res = (FileResourceItem)item.Tag;
                    if (res != null)
                    {
                        // A resource with no bytes ends the whole drag before anything is dragged.
                        byte[] bytes = DataModelExt.GetFileResourceBytes(Main.Data, res.Name);
                        if (bytes == null || bytes.Length == 0)
                            return;

                        // Temp files are named after the resource, so an existing temp file with
                        // that name is overwritten and later deleted.
                        string tempFile = Path.Combine(Path.GetTempPath(), res.Name);
                        File.WriteAllBytes(tempFile, bytes);
                        tempFiles.Add(tempFile);
                    }
                }

                try
                {
                    listViewFiles.DoDragDrop(new DataObject(DataFormats.FileDrop, tempFiles.ToArray()), DragDropEffects.Copy);
                }
                finally
                {
                    tempFiles.ForEach(tf => File.Delete(tf));
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("ListViewFiles_ItemDrag:", ex);
            }
        }

        private void ListViewFiles_ItemMouseHover(object sender, ListViewItemMouseHoverEventArgs e)
        {
            try
            {
                // listViewFiles.Tag holds the last hovered resource.
                // CustomizedToolTip1_TooltipImageGetter reads it through e.Control.Tag when the
                // tooltip for the list appears.
                ListViewItem item = e.Item;
                if (item == null)
                    return;

                // Keep hovered resource for the tooltip image getter
                listViewFiles.Tag = item.Tag;
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("ListViewFiles_ItemMouseHover:", ex);
            }
        }

        private void ListViewFiles_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0)
                    return;

                // Keys.Cancel as well as Delete removes the selected resources. DeleteResources
                // keeps those still in use.
                if (e.KeyCode == Keys.Cancel || e.KeyCode == Keys.Delete)
                {
                    List<FileResourceItem> resources = new List<FileResourceItem>();
                    foreach (ListViewItem item in listViewFiles.SelectedItems)
                    {
                        FileResourceItem res = (FileResourceItem)item.Tag;
                        if (res != null)
                            resources.Add(res);
                    }
                    DeleteResources(resources);
                }
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("ListViewFiles_KeyPress: ", ex);
            }
        }

        /// <summary>
        /// Supplies the tooltip's preview image and its text (name with size) for the hovered
        /// resource. When the control's Tag is null, the tooltip gets neither.
        /// </summary>
        private void CustomizedToolTip1_TooltipImageGetter(object sender, TooltipImageEventArgs e)
        {
            try
            {
                FileResourceItem res = (FileResourceItem)e.Control.Tag;
                if (res == null)
                    return;

                e.Image = DataModelExt.GetFileResourceImage(Main.Data, res.Name);
                e.Tooltip = DataModelExt.FileWithSize(res, true);
            }
            catch (Exception ex)
            {
                SystemUtil.Debug("CustomizedToolTip1_TooltipImageGetter: ", ex);
            }
        }

        /// <summary>
        /// Double-clicking opens the first selected resource from a temporary copy. Text, CSS and
        /// office files open for editing, and when SystemUtil.EditWithDefaultApplication returns
        /// true the edited temp file is embedded again through AddResources, with the size limit
        /// checked again. Any other extension opens for viewing and is not embedded again.
        /// </summary>
        private void listViewFiles_MouseDoubleClick(object sender, MouseEventArgs e)
        {
            try
            {
                if (listViewFiles.SelectedItems.Count == 0)
                    return;

                ListViewItem item = listViewFiles.SelectedItems[0];
                FileResourceItem res = (FileResourceItem)item.Tag;
                if (res == null)
                    return;

                string tempFile;
                switch (DataModelExt.FileExtension(res))
                {
                    case "css":
                    case "txt":
                    case "doc":
                    case "docx":
                    case "xls":
                    case "xlsx":
                        // Editable resources are embedded again after editing
                        tempFile = DataModelExt.SaveAsTempFile(res, false, true);
                        // Re-embedding happens only when this returns true. A false result leaves
                        // the resource unchanged.
                        bool edited = SystemUtil.EditWithDefaultApplication(tempFile);
                        if (!edited)
                            return;
                        break;

                    default:
                        string viewFile = DataModelExt.SaveAsTempFile(res, true, true);
                        SystemUtil.OpenWithDefaultApplication(viewFile);
                        return;
                }

                // This line is reached only from the editable branch, because the default branch
                // returns.
                AddResources(new string[] { tempFile });
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// The add menu opens only when no item is selected. The two CSS template entries are
        /// enabled only while there is no "player.css" resource and the license is not basic tier
        /// 0.
        /// </summary>
        private void ctxMenuResources_Opening(object sender, CancelEventArgs e)
        {
            if (listViewFiles.SelectedItems == null || listViewFiles.SelectedItems.Count == 0)
            {
                FileResourceItem cssRes = DataModelExt.FindResourceFile(Main.Data, "player.css");
                tsiAddCssNoLogo.Enabled = cssRes == null && !Main.IsBasicTier0License();
                tsiAddCssAndLogo.Enabled = cssRes == null && !Main.IsBasicTier0License();
            }
            else
            {
                e.Cancel = true;
            }
        }

        /// <summary>
        /// Shows a multi-select file dialog with the page's filter and passes the chosen files to
        /// AddResources. The dialog runs inside the using scope of SolidEdgeUtil.ThemeDisabled.
        /// </summary>
        private void BtnAddResource_Click(object sender, EventArgs e)
        {
            try
            {
                using (SolidEdgeUtil.ThemeDisabled(Main.SEApp))
                {
                    openFileDialog1.Filter = lng_addRes_filter;
                    openFileDialog1.Title = lng_addRes_title;
                    openFileDialog1.AutoUpgradeEnabled = true;
                    openFileDialog1.CheckFileExists = true;
                    openFileDialog1.DereferenceLinks = true;
                    openFileDialog1.Multiselect = true;
                    // The dialog is shared with tsiAddDrawing_Click. Clearing FileName drops the
                    // name left over from an earlier use or from the designer.
                    openFileDialog1.FileName = null;

                    DialogResult dr = openFileDialog1.ShowDialog();
                    if (dr == DialogResult.OK)
                    {
                        AddResources(openFileDialog1.FileNames);
                    }
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Toggles the panel, and UpdatePageUI moves the splitter to the matching position.
        /// </summary>
        private void ButtonResPanel_Click(object sender, EventArgs e)
        {
            resPanelOpen = !resPanelOpen;
            UpdatePageUI();
        }

        /// <summary>
        /// Does the same as the header's add button.
        /// </summary>
        private void tsiAddSolidEdgeFiles_Click(object sender, EventArgs e)
        {
            BtnAddResource_Click(sender, e);
        }

        /// <summary>
        /// Opens the image chooser with all current image resources. New files chosen inside it are
        /// embedded through the addImages callback. Once the chooser closes, the list is rebuilt
        /// whatever the result, and on OK the chosen image is selected in the list by name.
        /// </summary>
        private void tsiAddImageFiles_Click(object sender, EventArgs e)
        {
            try
            {
                // Collect existing image resources
                List<Forms.ImageBoxItem> imagePickList = new List<Forms.ImageBoxItem>();
                Forms.ImageBoxItem selImage = null;
                Main.Data.Resources.ForEach(res =>
                {
                    if (!DataModelExt.IsImageResource(res))
                        return;

                    Forms.ImageBoxItem item = new Forms.ImageBoxItem()
                    {
                        text = DataModelExt.FileWithSize(res, false),
                        image = DataModelExt.GetFileResourceImage(res),
                        tooltip = DataModelExt.FileWithSize(res, true),
                        tag = res
                    };
                    imagePickList.Add(item);
                });

                // Add new image files as resources, skipping oversized ones
                Func<IEnumerable<string>, List<FileResourceItem>> addImages = resToAdd =>
                {
                    // Inside the callback, files that do not exist or exceed MaxResourceFileSize
                    // are skipped without a warning, and errors on single files are ignored. Only
                    // the resources actually added are returned to the chooser.
                    List<FileResourceItem> addedRes = new List<FileResourceItem>();
                    if (resToAdd != null)
                    {
                        foreach (string file in resToAdd)
                        {
                            try
                            {
                                FileInfo fi = new FileInfo(file);
                                if (fi.Exists && !(fi.Length > MaxResourceFileSize))
                                {
                                    FileResourceItem res = DataModelExt.AddResourceFile(Main.Data, file, true);
                                    addedRes.Add(res);
                                }
                            }
                            catch (Exception) { }
                        }
                    }
                    return addedRes;
                };

                DialogResult dr = Forms.FormSelectImage.ShowSelectImageDialog(Main, Main, addImages,
                    LanguageManager.LNG("formSelectImage_text", "Select Image"),
                    new Font(FontFamily.GenericSerif, 8f), null, imagePickList, ref selImage);

                // The rebuild runs before the result is checked, because the callback may already
                // have added resources even when the chooser is cancelled.
                UpdateResourceList();
                UpdatePageUI();

                if (dr != DialogResult.OK)
                    return;
                if (selImage == null)
                    return;

                FileResourceItem selRes = (FileResourceItem)selImage.tag;
                // The list item is found by text search on the resource name, and the first match
                // is selected.
                ListViewItem[] found = UIUtil.FindInListView(listViewFiles, selRes.Name);
                if (found.Length != 0)
                {
                    found[0].Selected = true;
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        private void tsiAddCssNoLogo_Click(object sender, EventArgs e)
        {
            try
            {
                // The template is taken from the Web folder next to the add-in assembly. If
                // player.css is not there, nothing is added, but the list is still refreshed.
                string addinDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                string webDir = Path.Combine(addinDir, "Web");
                string cssFile = Path.Combine(webDir, "player.css");

                if (File.Exists(cssFile))
                {
                    DataModelExt.AddResourceFile(Main.Data, cssFile, false);
                }

                UpdateResourceList();
                UpdatePageUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Embeds an edited copy of the CSS template, plus player.png when it exists. The copy is
        /// written to the temp folder under the name player.css, which is the name
        /// ctxMenuResources_Opening looks for, and is deleted once it has been embedded.
        /// </summary>
        private void tsiAddCssAndLogo_Click(object sender, EventArgs e)
        {
            try
            {
                string addinDir = Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location);
                string webDir = Path.Combine(addinDir, "Web");
                string cssFile = Path.Combine(webDir, "player.css");
                string logoFile = Path.Combine(webDir, "player.png");

                if (File.Exists(cssFile))
                {
                    // Make the logo visible in the css template
                    string tempCss = Path.Combine(Path.GetTempPath(), "player.css");
                    string cssText = File.ReadAllText(cssFile);
                    // Every "display: none;" in the template is replaced, not only the first one.
                    cssText = cssText.Replace("display: none;", "display: normal;");
                    File.WriteAllText(tempCss, cssText);
                    DataModelExt.AddResourceFile(Main.Data, tempCss, false);
                    File.Delete(tempCss);
                }

                if (File.Exists(logoFile))
                {
                    DataModelExt.AddResourceFile(Main.Data, logoFile, false);
                }

                UpdateResourceList();
                UpdatePageUI();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Brings the toolbar and the splitter in line with the current node selection and
        /// resPanelOpen. It does nothing while the control is disposing, before OnInit, after
        /// PageDispose, or while the host unloads the page.
        /// </summary>
        private void UpdatePageUI()
        {
            if (Disposing || Main == null || Main.EdgeBarPageUnloading)
                return;

            try
            {
                // Update components operations state
                tsbSelectAll.Enabled = false;
                tsbUnselectAll.Enabled = false;
                tsbToggleSel.Enabled = false;
                // The three child-selection buttons are enabled only for a selected node that has
                // children.
                TreeNode tn = treeViewAsm.SelectedNode;
                if (tn != null && tn.Nodes.Count > 0)
                {
                    tsbSelectAll.Enabled = true;
                    tsbUnselectAll.Enabled = true;
                    tsbToggleSel.Enabled = true;
                }

                // With the panel open, the splitter sits 300 pixels above the bottom and can be
                // dragged. For a container 488 pixels high that gives a distance of 188. Math.Max
                // keeps the value at zero or above on a very short container.
                if (resPanelOpen)
                {
                    // Collapsed appearance - SplitterDistance is for setting panel 1 height when collapse
                    btnResPanel.Image = GardeFen.DesignConfigAddin.Properties.Resources.ArrowDown_16;

                    splitContainer1.SplitterDistance = Math.Max(splitContainer1.Height - 300, 0); // Grab panel2 300px height
                    splitContainer1.IsSplitterFixed = false;
                }
                else
                {
                    // With the panel closed, only the header row is left below the splitter. With
                    // the default 4-pixel splitter at normal DPI, a 488-pixel container gives 488
                    // - 4 - 30 = 454, and the splitter is fixed in place.
                    int fixedWid = Main.IsHighDPIMode ? 40 : 30;
                    btnResPanel.Image = GardeFen.DesignConfigAddin.Properties.Resources.ArrowUp_16;
                    splitContainer1.SplitterDistance = Math.Max(splitContainer1.Height - splitContainer1.SplitterWidth - fixedWid, 0);
                    splitContainer1.IsSplitterFixed = true;
                }

                // The arrow image was just replaced, so it is adjusted for the theme here rather
                // than in ApplyTheme.
                UIUtil.AdjustImageByTheme(btnResPanel, Main.Settings.IsDarkTheme, Const.Icon_Brighten_Factor_DarkTheme, resPanelOpen);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main.Window, ex);
            }
        }

        /// <summary>
        /// Shows a message in place of the tree header. Translate puts the normal header back.
        /// </summary>
        public void SetUIErrorMsg(string errMsg)
        {
            lblTreeHeader.Text = errMsg;
        }

        #endregion


        #region Mouse selection

        /// <summary>
        /// The picker callback. The clicked graphic object is turned into a reference key, and the
        /// model is checked through AddSelectedModelByKey, which adds a node in list mode if
        /// needed. Objects without a key are ignored.
        /// </summary>
        private void OnMouseClick(object obj)
        {
            try
            {
                if (obj == null)
                    return;

                // Need to get occurrence -> if not include in the tree - simulate one and save modelinfo back
                string key = SolidEdgeUtil.GetBase64RefKeyFromItem(obj);
                // A null key means the clicked item has no reference key, so nothing is added.
                if (key != null)
                {
                    AddSelectedModelByKey(key);
                }
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(this, ex);
            }
        }

        /// <summary>
        /// Disposes any earlier picker, starts a new one in model mode, checks the button, shows
        /// the picking prompt on the status bar and switches to a cross cursor. When the picker
        /// command terminates, onTerminate ends picking here as well. Errors are swallowed, and
        /// _lockEvents stays set until the finally block.
        /// </summary>
        void StartMousePick()
        {
            _lockEvents = true;

            try
            {
                Action onTerminate = () =>
                {
                    EndMousePick();
                };

                if (_picker != null)
                    _picker.Dispose();

                // Main is read with a null check here, but the status bar and cursor lines below
                // use it directly.
                _picker = new MyMousePicker(Main?.SEApp, new Action<object>(OnMouseClick), onTerminate);
                _picker.StartCommand(SolidEdgePicker.PickerMode.models);
                tsbMousePick.Checked = true;
                Main.SEApp.StatusBar = lng_selectComponents;
                Main.Cursor = Cursors.Cross;
            }
            catch (Exception) { }
            finally
            {
                _lockEvents = false;
            }
        }

        /// <summary>
        /// Unchecks the button first. The status bar and cursor are restored only when a picker
        /// existed. The finally block sets _picker to null even if disposal failed, so a second
        /// call only unchecks the button.
        /// </summary>
        void EndMousePick()
        {
            _lockEvents = true;

            try
            {
                tsbMousePick.Checked = false;
                if (_picker == null)
                    return;

                _picker.Dispose();
                Main.SEApp.StatusBar = lng_pageDesc;
                Main.Cursor = Cursors.Default;
            }
            catch (Exception) { }
            finally
            {
                _picker = null;
                _lockEvents = false;
            }
        }

        /// <summary>
        /// Escape ends picking, but only while a picker is active and no start or end is in
        /// progress.
        /// </summary>
        private void TreeView1_KeyDown(object sender, KeyEventArgs e)
        {
            try
            {
                if (_lockEvents || _picker == null)
                    return;

                if (e.KeyCode == Keys.Escape)
                {
                    EndMousePick();
                }
            }
            catch (Exception) { }
        }

        #endregion

        /// <summary>
        /// Resolves the selected node to a ModelInfo. A draft node is looked up with the key "DFT|"
        /// plus its text, and other nodes by their model key. If the data has no entry, a model is
        /// built from the occurrence, and that model is not added to the data here.
        /// </summary>
        private ModelInfo GetModelFromSelectedNode()
        {
            TreeNode tn = treeViewAsm.SelectedNode;
            string key = (string)tn?.Tag;

            if (key == "$DRAFTFILEKEY$")
            {
                key = "DFT|" + tn.Text;
            }

            ModelInfo model = DataModelExt.GetModelByKey(Main.Data, key);
            if (model == null)
            {
                Occurrence occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, key);
                model = ModelInfoUtil.CreateModelInfoFromOccurrence(key, occ);
            }

            return model;
        }

        /// <summary>
        /// Checking the node stores the model as selected, through treeView1_AfterCheck, before a
        /// quick action attaches inputs and actions to it.
        /// </summary>
        private void CheckSelectedNode()
        {
            TreeNode tn = treeViewAsm.SelectedNode;
            if (tn == null)
                return;

            // Check tn to make sure model will be added
            tn.Checked = true;
        }

        private void ucPageAssembly_EnabledChanged(object sender, EventArgs e)
        {

        }

        /// <summary>
        /// Opens the folder of the selected node's file with that file selected. The file is the
        /// main assembly's path; for a draft, its stored file or a file resolved by name from
        /// Main.AsmPath; for a component, its file passed through PathUtil.StripFamilyName. Nothing
        /// happens when no file is found.
        /// </summary>
        private void LocateFileToolStripMenuItem_Click(object sender, EventArgs e)
        {
            string name = treeViewAsm.SelectedNode.Text;
            string key = (string)treeViewAsm.SelectedNode.Tag;

            string file = string.Empty;
            switch (key)
            {
                case "$MAINASMKEY$":
                    // The main assembly path is built from the folder and file name the host
                    // keeps, not from the data.
                    file = Path.Combine(Main.AsmPath, Main.AsmFile);
                    break;

                case "$DRAFTFILEKEY$":
                    ModelInfo model0 = DataModelExt.GetDraftModelByFile(Main.Data, name);
                    if (model0 != null)
                    {
                        file = model0.File;
                        break;
                    }
                    // Not found, use name to refind model by its dwg name
                    PathUtil.FileResolve(Main.AsmPath, "", name, out file);
                    break;

                default:
                    ModelInfo model = DataModelExt.GetModelByKey(Main.Data, key);
                    if (model == null)
                    {
                        Occurrence occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, key);
                        model = ModelInfoUtil.CreateModelInfoFromOccurrence(key, occ);
                    }
                    if (model != null)
                        file = PathUtil.StripFamilyName(model.File);
                    break;
            }

            if (String.IsNullOrEmpty(file))
                return;

            UIUtil.OpenFolderSelectFiles(file);
        }

        // Hide some items in component menu
        private void CtxMenuModels_Opening(object sender, System.ComponentModel.CancelEventArgs e)
        {
            // Every quick action starts disabled, and the drawing items start hidden. They are
            // turned on below according to the node. The menu is cancelled for nodes without a key
            // and for missing-file nodes.
            tsiAddVariable.Enabled = false;
            tsiAddProperty.Enabled = false;
            tsiAddExport.Enabled = false;
            tsiAddFamily.Enabled = false;
            tsiAddMaterial.Enabled = false;
            tsiAddFacestyle.Enabled = false;

            // Gleanup tobe display items
            tsiLocateFile.Visible = true;
            tsiOpenDrawing.Visible = false;
            tsiAddDrawing.Visible = false;
            tsiRenameDrawing.Visible = false;

            TreeNode tn = treeViewAsm.SelectedNode;
            string key = (string)treeViewAsm.SelectedNode?.Tag;
            if (string.IsNullOrEmpty(key))
            {
                e.Cancel = true;
                return;
            }

            if (key == "$MISSINGFILEKEY$")
            {
                e.Cancel = true;
                return;
            }

            // Opening the menu on a draft node creates or updates its draft model in the data. The
            // key then becomes "DFT|" plus the draft model's name, so the lookups below find that
            // entry. A top-level draft without a parent keeps its "$DRAFTFILEKEY$" key.
            if (key == "$DRAFTFILEKEY$")
            {
                // Create Draft Model Info - from "Add Draft Only"
                TreeNode tnParent = tn?.Parent;
                if (tnParent != null)
                {
                    ModelInfo mdlInfo = null;
                    string modelKey = (string)tnParent.Tag;
                    mdlInfo = DataModelExt.GetModelByKey(Main.Data, modelKey);
                    ModelInfo draftModel = ModelInfoUtil.CreateDraftModelInfoFromFile(Main.AsmPath, mdlInfo, tn.Text);

                    DataModelExt.AddOrUpdateDraftModel(Main.Data, draftModel, true);
                    key = "DFT|" + draftModel.Name;
                }

                tsiOpenDrawing.Visible = true;
                tsiRenameDrawing.Visible = true;
            }

            ModelInfo model = DataModelExt.GetModelByKey(Main.Data, key);

            // Variable, property and export actions are enabled only for a model already stored in
            // the data. A component found only through its occurrence gets just the type-based
            // items below.
            if (model != null)
            {
                tsiAddVariable.Enabled = true;
                tsiAddProperty.Enabled = true;
                tsiAddExport.Enabled = true;
            }

            if (model == null)
            {
                Occurrence occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, key);
                model = ModelInfoUtil.CreateModelInfoFromOccurrence(key, occ);
            }
            if (model == null)
                return;
            
            // For example, a part enables material and facestyle and shows Add Drawing. A family
            // assembly enables Add Families. A drawing shows Open Drawing. Any type not listed
            // cancels the menu.
            switch (model.Type)
            {
                case ModelInfo.EModelType.assembly: // Closed or not closed
                    tsiAddDrawing.Visible = true;
                    break;

                case ModelInfo.EModelType.assembly_fam:
                    tsiAddFamily.Enabled = true;
                    break;

                case ModelInfo.EModelType.part: // Closed or not closed
                case ModelInfo.EModelType.part_alt:
                    tsiAddDrawing.Visible = true;
                    tsiAddMaterial.Enabled = true;
                    tsiAddFacestyle.Enabled = true;
                    break;

                case ModelInfo.EModelType.drawing: // Closed or not closed
                    tsiOpenDrawing.Visible = true;
                    break;

                default:
                    e.Cancel = true;
                    break;
            }
        }

        /// <summary>
        /// Opens the selected draft in Solid Edge, using its stored file or, if the data has no
        /// entry, a file resolved by name from Main.AsmPath. A missing file gives a warning naming
        /// the path. Nodes other than drafts do nothing.
        /// </summary>
        private void TsiOpenDrawing_Click(object sender, EventArgs e)
        {
            string name = treeViewAsm.SelectedNode.Text;
            string key = (string)treeViewAsm.SelectedNode.Tag;
            if (key == "$DRAFTFILEKEY$")
            {
                ModelInfo model0 = DataModelExt.GetDraftModelByFile(Main.Data, name);
                string file;
                if (model0 == null)
                {
                    // Not found, use name to refind model by its dwg name
                    PathUtil.FileResolve(Main.AsmPath, "", name, out file);
                }
                else
                {
                    file = model0.File;
                }

                if (!File.Exists(file))
                {
                    UIUtil.ShowWarningDialog(Main, "File not found: " + file);
                    return;
                }
                Main.SEApp.Documents.Open(file);
            }
        }

        /// <summary>
        /// Copies a chosen drawing next to the selected model under a name that starts with the
        /// model's base name, relinks it to the model, and adds a draft node unless one with that
        /// file name exists. Example: for C:\m\Bracket.par and a chosen D:\x\Sheet_A.dft, the copy
        /// goes to C:\m\ and, since its name does not start with "Bracket", becomes Bracket_A.dft.
        /// A chosen Bracket_B.dft already in C:\m\ is used in place without copying.
        /// </summary>
        private void tsiAddDrawing_Click(object sender, EventArgs e)
        {
            try
            {
                // Find local parent folder, current node model info
                TreeNode tnSelected = treeViewAsm.SelectedNode;
                string name = tnSelected.Text;
                string key = (string)tnSelected.Tag;
                string path = string.Empty;

                // Get file and path from mdlInfo
                ModelInfo mdlInfo = DataModelExt.GetModelByKey(Main.Data, key);
                switch (key)
                {
                    case "$MAINASMKEY$":
                        path = Path.Combine(Main.AsmPath, Main.AsmFile);
                        break;

                    // Draft nodes cannot receive another drawing.
                    case "$DRAFTFILEKEY$":
                        return;

                    default:
                        if (mdlInfo == null)
                        {
                            Occurrence occ = SolidEdgeUtil.GetOccurrenceFromBase64Key(Main.KeyContext, key);
                            mdlInfo = ModelInfoUtil.CreateModelInfoFromOccurrence(key, occ);
                        }
                        if (mdlInfo != null)
                            path = PathUtil.StripFamilyName(mdlInfo.File);
                        break;
                }

                // Exit if no parent folder and model info
                if (string.IsNullOrEmpty(path)) return;
                if (mdlInfo == null) return;


                // Find parent model dir and base name
                string parentDir = Path.GetDirectoryName(path);
                string parentBase = Path.GetFileNameWithoutExtension(path);

                // Choose a external file
                string srcFile = string.Empty;
                try
                {
                    using (SolidEdgeUtil.ThemeDisabled(Main.SEApp)) // Theme is applied at menu, but remove at non menu
                    {
                        string title = LanguageManager.LNG1("ucPageAssembly_addDrawing_title", "Add Drawing File to Model '{0}'", parentBase);
                        openFileDialog1.Filter = "Drawing Files (*.dft)|*.dft";
                        openFileDialog1.Title = title;
                        openFileDialog1.AutoUpgradeEnabled = true;
                        openFileDialog1.CheckFileExists = true;
                        openFileDialog1.DereferenceLinks = false;
                        openFileDialog1.Multiselect = false;
                        openFileDialog1.InitialDirectory = parentDir;
                        openFileDialog1.FileName = null;

                        DialogResult dr = openFileDialog1.ShowDialog();
                        if (dr == DialogResult.OK)
                        {
                            srcFile = openFileDialog1.FileName;
                        }
                    }
                }
                catch (System.Exception ex)
                {
                    UIUtil.ShowExceptionDialog(this, ex);
                }

                // Create a new draft file from .
                if (string.IsNullOrEmpty(srcFile)) return;
                if (!VBNetUtility.FileExist(srcFile)) return;

                // Govern src file name against target folder and draft base name
                string tarDft = srcFile;  // Initalize with srcFile
                string tarName = VBNetUtility.Path2File(srcFile);  // Initalize with srcFile
                string tarBase = VBNetUtility.File2Base(srcFile);  // Initalize with srcFile
                
                // A file from another folder is redirected to the model's folder, keeping its name
                // for now.
                if (!VBNetUtility.IsSameFileDir(path, srcFile, false))
                {
                    tarDft = Path.Combine(parentDir, tarName);
                }

                // Rename again if not begin with prefix
                if (!tarName.StartsWith(parentBase))
                {
                    // Only the part after the first underscore is kept, so "Sheet_A" gives "A". A
                    // base without an underscore, such as "Layout", is kept whole and gives
                    // Bracket_Layout.dft.
                    if (tarBase.Contains('_'))
                    {
                        string[] arr = tarBase.Split(new char[] { '_' }, 2);
                        if (arr.Length == 2)
                        {
                            tarBase = arr[1];
                        }
                    }

                    // The suffix is joined to the model base with an underscore, which is the same
                    // pattern CreateDraftNodesIfExist finds with its "_*" wildcard.
                    string expectedBase = parentBase + "_" + tarBase;   // Consitent with solidedge default drawing name
                    tarDft = PathUtil.ChangeBase(tarDft, expectedBase);
                }

                // Only copy a draft file named a final name starting with model file base
                if (!PathUtil.IsSameFileFullPath(srcFile, tarDft))
                    File.Copy(srcFile, tarDft, true);

                // Any message returned by the relink is shown in an info dialog.
                bool rst = SolidEdgeActions.DraftRelink(tarDft, "", path, out string msg, out string relinkTitle);
                if (!string.IsNullOrEmpty(relinkTitle)) UIUtil.ShowInfoDialog(Main, msg); // Priority: Required I/O Error Notice
                else if (!string.IsNullOrEmpty(msg)) UIUtil.ShowInfoDialog(Main, msg);

                // dft is relinked to main model
                foreach (TreeNode tn in tnSelected.Nodes)
                {
                    // If the model node already has a draft child with the target file name, no
                    // second node is added.
                    string tag = (string)tn.Tag;
                    if (tag == "$DRAFTFILEKEY$" && PathUtil.IsSameFileName(tn.Text, tarDft))
                    {
                        return;
                    }
                }

                // The new node starts unchecked. Checking it later stores the draft as selected
                // through treeView1_AfterCheck.
                ModelInfo model = ModelInfoUtil.CreateDraftModelInfoFromFile(Main.AsmPath, mdlInfo, VBNetUtility.Path2File(tarDft));
                TreeNode tnDraft = CreateDraftNode(model);
                tnSelected.Nodes.Add(tnDraft);
                tnDraft.EnsureVisible();
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Renames a draft on disk to "base_suffix.dft", where base is the part of the name before
        /// the first underscore. A suffix of spaces gives "base.dft". The new name must not match,
        /// ignoring case, any other draft in the data. The data entry and the node label are then
        /// updated.
        /// </summary>
        private void tsiRenameDrawing_Click(object sender, EventArgs e)
        {
            // Find local parent folder, current node model info
            TreeNode tnSelected = treeViewAsm.SelectedNode;
            string name = tnSelected.Text;
            string key = (string)tnSelected.Tag;
            string parentModelName = tnSelected.Parent?.Text;

            // Only draft nodes can be renamed, and only drafts already stored in the data.
            if (key != "$DRAFTFILEKEY$")
                return;

            ModelInfo model = DataModelExt.GetDraftModelByFile(Main.Data, name);
            if (model == null)
                return;

            string shortFile = DataModelExt.ShortFileName(model);
            List<string> draftFiles = ModelInfoUtil.GetAllDraftModelFiles(Main.Data);
            draftFiles.Remove(shortFile);

            string fileBase = Path.GetFileNameWithoutExtension(shortFile);
            string lastName = string.Empty;

            // Rename create new base_xxxx.dft -> Select base_xyyy.dft
            if (fileBase.Contains('_'))
            {
                // The split happens at the first underscore only. For example,
                // "Frame_front_left.dft" gives the base "Frame" and the suffix "front_left", and
                // the suffix is offered as the default input.
                string[] arr = fileBase.Split(new char[] { '_' }, 2);
                if (arr.Length == 2)
                {
                    fileBase = arr[0];
                    lastName = arr[1];
                }
            }

            string newName = string.Empty;
            using (SolidEdgeUtil.ThemeDisabled(Main.SEApp)) // In dull color, need Theme.Default for InputBox
            {
                string prompt = LanguageManager.LNG("ucPageAssembly_renDrawing_prompt", "Provide an unique suffix name for drawing filename, space for base name");
                string title = LanguageManager.LNG1("ucPageAssembly_renDrawing_title", "Rename Drawing for '{0}'", parentModelName);
                newName = Microsoft.VisualBasic.Interaction.InputBox(prompt, title, lastName);
            }
            try
            {
                // An unchanged suffix, or the empty text of a cancelled input box, does nothing; a
                // space gives the base name.
                if (newName == lastName || newName.Length == 0) return;

                // For example, base "Frame" with the input "side" gives "Frame_side.dft".
                string nextFile = fileBase;
                if (!string.IsNullOrWhiteSpace(newName)) nextFile += "_" + newName;
                nextFile += ".dft";

                // Check duplicate
                if (CollUtil.SafeContainsIC(draftFiles, nextFile))
                {
                    string message = LanguageManager.LNG1("ucPageAssembly_renDrawing_exists", "Another drawing with name '{0}' already exist, please choose another name.", nextFile);
                    UIUtil.ShowWarningDialog(Main, message);
                    return;
                }

                // Rename file and update main drawing name
                string oldFile = model.File;
                string newFile = Path.Combine(Path.GetDirectoryName(oldFile), nextFile);

                // The file is moved on disk first, and then the stored draft is renamed. The node
                // label changes only when RenameDraftModel returns a model.
                File.Move(oldFile, newFile);
                ModelInfo newModel = DataModelExt.RenameDraftModel(Main.Data, oldFile, newFile);
                if (newModel == null)
                {
                    string message = LanguageManager.LNG2("ucPageAssembly_renDrawing_unable", "Unable to rename draft file from '{0}' to '{1}'", name, nextFile);
                    UIUtil.ShowWarningDialog(Main, message);
                    return;
                }
                tnSelected.Text = nextFile;
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// All quick-action handlers follow one pattern. They resolve the model behind the selected
        /// node, check the node so the model is stored as selected, and then run the action. Errors
        /// are shown in a dialog owned by Main.
        /// </summary>
        private void tsiAddVariable_Click(object sender, EventArgs e)
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if (model == null) return;

                CheckSelectedNode();

                // Do NOT use model.Refkey since it is not add back to model list when shows no checkbox
                DoAddVariableAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tsiAddProperty_Click(object sender, EventArgs e)
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if(model == null) return;

                CheckSelectedNode();

                // Do NOT use model.Refkey since it is not add back to model list when shows no checkbox
                DoAddPropertyAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tsiAddExport_Click(object sender, EventArgs e)
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if (model == null) return;

                CheckSelectedNode();

                // Do NOT use model.Refkey since it is not add back to model list when shows no checkbox
                DoAddExportAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tsiAddFamily_Click(object sender, EventArgs e)
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if (model == null) return;

                CheckSelectedNode();

                // Do NOT use model.Refkey since it is not add back to model list when shows no checkbox
                DoAddFamilyAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tsiAddMaterial_Click(object sender, EventArgs e)
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if (model == null) return;

                CheckSelectedNode();

                // Do NOT use model.Refkey since it is not add back to model list when shows no checkbox
                DoAddMaterialAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        private void tsiAddFacestyle_Click(object sender, EventArgs e) // Added for Faststyle option in parts context menu
        {
            try
            {
                ModelInfo model = GetModelFromSelectedNode();
                if (model == null) return;

                CheckSelectedNode();

                DoAddFacestyleAction(model);
            }
            catch (Exception ex)
            {
                UIUtil.ShowExceptionDialog(Main, ex);
            }
        }

        /// <summary>
        /// Creates a required numeric input for each chosen driving variable, plus a variable-set
        /// action that reads that input on this model and, optionally, on other models. Variables
        /// come from the file for drawings, and otherwise from the model's document or occurrence.
        /// A variable whose input name is already taken is skipped with a warning. Afterwards the
        /// wizard moves to the inputs page at the first new field.
        /// </summary>
        private void DoAddVariableAction(ModelInfo model)
        {
            if (model == null)
                return;

            List<ModelInfo> SelectedModels = new List<ModelInfo>();
            SelectedModels.Add(model);

            List<VariableItem> vars = null;

            // Get vars from document
            if (DataModelExt.IsDrawingModel(model))
            {
                // set pdoc to document even when model is missing, var will be refreshed when reload
                String docPath = model.File;
                vars = SolidEdgeUtil.GetVariables(Main.SEApp, docPath,
                    SolidEdgeUtil.E_VarSelectorType.DrivingOnly, SolidEdgeUtil.OpenModeEnum.LoadUnactivatedIfMissing);
            }
            else
            {
                // get doc part for doc
                Object mdocOrOcc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                vars = SolidEdgeUtil.GetVariables(mdocOrOcc, SolidEdgeUtil.E_VarSelectorType.DrivingOnly);
            }

            // Early exit for no variables
            if (vars == null || vars.Count == 0)
            {
                // If no driving variable is found, no dialog opens and nothing is created.
                String msg = LanguageManager.LNG("pnlVariableRule_noDrivingVariables", "No driving variable(s) defined for model [{0}].");
                UIUtil.ShowWarningDialog(Main, string.Format(msg, model.Name));
                return;
            }

            // Select rules, add new rules if not existed
            List<VariableItem> varsSelected = new List<VariableItem>();
            // The selector fills varsSelected. Cancelling, or picking nothing, leaves the data
            // untouched.
            DialogResult dr = Forms.FormVariableSelector.ShowVariableSelector(Main.Window, Main.Settings?.UserSettings, model.Name, true,
                false, Forms.FormVariableSelector.E_VarFilterType.DrivingOnly, true, vars, "", null, ref varsSelected);
            if (dr != DialogResult.OK)
                return;
            if (varsSelected.Count == 0)
                return;

            // Choose models to apply the action
            List<ModelInfo> CommonModels = new List<ModelInfo>();
            // Other models are offered only if every chosen variable exists in them. For example,
            // with Width and Height chosen, a model that holds only Width is not offered. Models
            // whose key does not resolve are skipped.
            List<ModelInfo> OtherModels = Main.Data.Models.Values.Where(m => !m.Equals(model)).ToList();
            foreach (ModelInfo mdl in OtherModels)
            {
                object mdlOcc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, mdl.Refkey, "");
                if (mdlOcc == null)
                    continue;
                if (varsSelected.TrueForAll(var => SolidEdgeUtil.VariableExist(mdlOcc, var)))
                    CommonModels.Add(mdl);
            }
            // The chooser appears only if at least one other model qualifies, with the current
            // model first in the list. Choosing no model stops the action before any input is
            // created.
            if (CommonModels.Count > 0)
            {
                CommonModels.Insert(0, model);
                List<ModelInfo> SelectedOccr = SelectModels(lng_multimodel_text, CommonModels, SelectedModels);

                if (SelectedOccr == null || SelectedOccr.Count == 0)
                    return;

                // Populate applied action occordingly
                SelectedModels = SelectedOccr;
            }

            // Create Action foreach parm
            InputField iField = null;
            foreach (VariableItem varItem in varsSelected)
            {
                string varName = varItem.Name;
                // A variable with discrete values becomes a dropdown instead of a text box.
                bool discreteValues = varItem.DiscreteValues != null && varItem.DiscreteValues.Length != 0;

                InputField iField0 = DataModelExt.GetFieldByName(Main.Data, varName);
                if (iField0 != null)
                {
                    // Notice
                    UIUtil.ShowWarningDialog(Main, string.Format(lng_input_exist, varName));
                    continue;
                }

                iField0 = new InputField();
                iField0.Name = varName;
                iField0.Label = LanguageManager.LNG1("ucPageAssembly_param_enter", "Enter a value for parameter {0}", varName);
                iField0.Description = varItem.Description;
                iField0.ControlType = InputField.EFieldControlType.textbox;
                iField0.Required = true;
                iField0.DataType = InputField.EFieldDataType.@double;
                // Position is read again for each field, after the previous field has been added
                // to Main.Data.Inputs.
                iField0.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;

                // New discrete field
                if (discreteValues)
                {
                    SE_UOM_Length unitL = Main.Settings.UOMLength;
                    String dispUomL = UOMUtil.LengthUOM(unitL);
                    SE_UOM_Angle unitA = Main.Settings.UOMAngle;
                    String dispUomA = UOMUtil.AngleUOM(unitA);

                    iField0.ControlType = InputField.EFieldControlType.dropdown;
                    foreach (double var in varItem.DiscreteValues)
                    {
                        FieldValue fv0 = new FieldValue();

                        // Favor Unit Setting, Use Unit factor to truncate decimal digits
                        double var1 = var;
                        // Length and angle values are converted from database units to the user's
                        // unit, and the prompt is the converted number followed by the unit text.
                        // Other kinds keep the raw value and get no prompt.
                        switch (varItem.UType)
                        {
                            case SolidEdgeUtil.E_UType.Length:
                                var1 = UOMUtil.Length_Database_To_Unit(var, unitL);
                                fv0.Prompt = SafeUtil.ValToStr(var1) + " " + dispUomL;
                                break;
                            case SolidEdgeUtil.E_UType.Angle:
                                var1 = UOMUtil.Angle_Database_To_Unit(var, unitA);
                                fv0.Prompt = SafeUtil.ValToStr(var1) + " " + dispUomA;
                                break;
                        }
                        fv0.Value = var1;

                        iField0.Values.Add(fv0);
                    }
                }


                // iField keeps the first created field, which is the one the inputs page opens on.
                if (iField == null) iField = iField0;

                double varVal = varItem.UValue;
                // The initial value goes through the same unit conversion for length and angle,
                // and is the raw value otherwise.
                switch(varItem.UType)
                {
                    case SolidEdgeUtil.E_UType.Length:
                        iField0.UomType = InputField.EFieldUomType.length;
                        iField0.InitialValue = SafeUtil.ValToStr(UOMUtil.Length_Database_To_Unit(varVal, Main.Settings.UOMLength));
                        break;
                    case SolidEdgeUtil.E_UType.Angle:
                        iField0.UomType = InputField.EFieldUomType.angle;
                        iField0.InitialValue = SafeUtil.ValToStr(UOMUtil.Angle_Database_To_Unit(varVal, Main.Settings.UOMAngle));
                        break;
                    default:
                        iField0.UomType = InputField.EFieldUomType.none;
                        iField0.InitialValue = SafeUtil.ValToStr(varItem.UValue);
                        break;
                }


                Main.Data.Inputs.Add(iField0);

                // Each target model gets the action once. An existing variable-set action for the
                // same variable is left as it is.
                foreach (ModelInfo mdl in SelectedModels)
                {
                    AddSetVariableActionForModel(mdl, iField0, varName);
                }
            }

            if (iField != null)
            {
                Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
            }
        }

        ModelAction GetExistingSetVariableQuickAction(ModelInfo model, string varName)
        {
            return model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.variableset && act.RefEntity == varName);
        }

        /// <summary>
        /// Appends a variable-set action reading "Input." plus the field's variable name, at the
        /// model's next action position. Nothing is added if the model already has one for varName.
        /// </summary>
        void AddSetVariableActionForModel(ModelInfo model,InputField iField, string varName)
        {
            ModelAction newAct = GetExistingSetVariableQuickAction(model, varName);

            if (newAct == null)
            {
                // Create actions for model 
                newAct = new ModelAction();
                newAct.Type = ModelAction.EActionType.variableset;
                newAct.RefEntity = varName;
                newAct.Expression = "Input." + DataModelExt.VariabilizedName(iField);
                newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(newAct);
            }
        }

        /// <summary>
        /// Same flow as variables, for document properties. Each chosen property gets an optional
        /// text input whose initial value is the current value in quotes. Non-drawing models also
        /// offer the occurrence-only properties. The selector's multi-model option opens the model
        /// chooser over all stored models.
        /// </summary>
        private void DoAddPropertyAction(ModelInfo model)
        {
            if (model == null)
                return;

            List<ModelInfo> SelectedModels = new List<ModelInfo>();
            SelectedModels.Add(model);

            string[] excludedPropNames = GardeFen.DesignConfigAddin.Const.Def_ExcludedPropProperties_Write;

            List<PropertyItem> props = null;

            // Get properties from document, included standard and custom properties
            if (DataModelExt.IsDrawingModel(model))
            {
                // set pdoc to document even when model is missing, var will be refreshed when reload
                String docPath = model.File;
                // Excluded categories and names come from Const. The write-exclusion list keeps
                // those properties out of the selector.
                props = SolidEdgeUtil.GetProperties(
                    Main.SEApp, docPath, GardeFen.DesignConfigAddin.Const.Def_ExcludedPropCategories, excludedPropNames, false, true);
            }
            else
            {
                // get doc part for doc
                Object mdocOrOcc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                props = SolidEdgeUtil.GetProperties(
                    mdocOrOcc, GardeFen.DesignConfigAddin.Const.Def_ExcludedPropCategories, excludedPropNames, false, true);

                // Include 2 extra custom props - _InstanceName and _PathName for Setter since these are only accessible as occurrence
                props.AddRange(SolidEdgeUtil.GetOccurrenceProperties(mdocOrOcc));
            }

            // Early exit for no variables
            if (props == null || props.Count() == 0)
            {
                String msg = LanguageManager.LNG("pnlPropertyRule_noProperties", "No properties defined for model [{0}].");
                UIUtil.ShowWarningDialog(Main, string.Format(msg, model.Name));
                return;
            }

            // Select rules, add new rules if not existed
            List<PropertyItem> propsSelected = new List<PropertyItem>();
            DialogResult dr = Forms.FormPropertySelector.ShowPropertySelector(Main.Window, Main.Settings?.UserSettings,
                  model.Name, true, props, "", ref propsSelected, lng_multimodel_flag, false, out bool toApplyAll);
            if (dr != DialogResult.OK)
                return;

            if (propsSelected.Count == 0)
                return;

            // Choose models to apply the action
            if (toApplyAll)
            {
                // All stored models are offered, with the current model preselected.
                List<ModelInfo> SelectedOccr = SelectModels(lng_multimodel_text, Main.Data.Models.Values.ToList(), SelectedModels);
                if (SelectedOccr == null || SelectedOccr.Count == 0)
                    return;
                SelectedModels = SelectedOccr;
            }

            // Create Actions for it
            InputField iField = null;
            foreach (PropertyItem propItem in propsSelected)
            {
                string propName = propItem.Name;

                InputField iField0 = DataModelExt.GetFieldByName(Main.Data, propName);
                if (iField0 != null)
                {
                    // Notice
                    UIUtil.ShowWarningDialog(Main, string.Format(lng_input_exist, propName));
                    continue;
                }

                iField0 = new InputField();
                iField0.Name = propName;
                iField0.Label = LanguageManager.LNG1("ucPageAssembly_prop_enter", "Enter a value for property {0}", propName);
                iField0.Description = "";
                iField0.ControlType = InputField.EFieldControlType.textbox;
                iField0.Required = false;
                iField0.DataType = InputField.EFieldDataType.@string;
                iField0.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField0.UomType = InputField.EFieldUomType.none;
                // An empty current value gives an empty initial value instead of a pair of quotes.
                iField0.InitialValue = string.IsNullOrEmpty(propItem.Value) ? "" : SafeUtil.AddQuote(propItem.Value);

                if (iField == null) iField = iField0;
                Main.Data.Inputs.Add(iField0);

                foreach (ModelInfo mdl in SelectedModels)
                {
                    AddSetPropertyActionForModel(mdl, iField0, propItem, propName);
                }

            }

            if (iField != null)
            {
                Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
            }
        }

        ModelAction GetExistingSetPropertyQuickAction(ModelInfo model, string propName)
        {
            return model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.propertyset && act.RefEntity == propName);
        }

        /// <summary>
        /// Appends a property-set action whose expression reads the input, unless
        /// GetExistingSetPropertyQuickAction finds one for propName. RefEntity stores the
        /// PropertyItem's fully qualified name.
        /// </summary>
        void AddSetPropertyActionForModel(ModelInfo model, InputField iField, PropertyItem propItem, string propName)
        {
            ModelAction newAct = GetExistingSetPropertyQuickAction(model, propName);

            if (newAct == null)
            {
                // Create actions for model 
                newAct = new ModelAction();
                newAct.Type = ModelAction.EActionType.propertyset;
                newAct.RefEntity = propItem.FullyQualifiedPropName(); // assembly occurrence need the var for the main occ;
                newAct.Expression = "Input." + DataModelExt.VariabilizedName(iField);
                newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(newAct);
            }
        }


        /// <summary>
        /// Icon callback for the material picker. The argument is ignored, so every material shows
        /// the "MATERIAL-SET" icon.
        /// </summary>
        static string MaterialIconKey(string material) => "MATERIAL-SET";
        
        /// <summary>
        /// Creates or reuses one dropdown input per model base name; for Frame.par the field is
        /// "Material_Frame". Its values are replaced by the chosen materials each time, and
        /// material-set actions on the chosen models read that input. The materials offered come
        /// from the main assembly document. The preselection comes from the field's values or, if
        /// it has none, the model's current material.
        /// </summary>
        private void DoAddMaterialAction(ModelInfo model)
        {
            if (model == null)
                return;

            List<ModelInfo> SelectedModels = new List<ModelInfo>();
            SelectedModels.Add(model);

            string modelBaseName = Path.GetFileNameWithoutExtension(model.File);
            string modelFileName = Path.GetFileName(model.File);
            string materialField = "Material_" + modelBaseName;
            string prevMaterialName = "";
            List<string> prevSavedMaterials = new List<string>();

            InputField iField = DataModelExt.GetFieldByName(Main.Data, materialField);
            if (iField != null)
            {
                prevSavedMaterials = iField.Values.Select(v => v.Value.ToString()).ToList();
            }

            // The current material is read only when the field has no values yet. Only then does
            // prevMaterialName feed the initial value of a newly created field.
            if (prevSavedMaterials.Count == 0)
            {
                string prevSavedFile;
                prevMaterialName = SolidEdgeActions.GetMaterialName(Main.KeyContext, model.Refkey, out prevSavedFile);
                if (!String.IsNullOrEmpty(prevMaterialName))
                {
                    prevSavedMaterials.Add(prevMaterialName);
                }
            }

            // For the live session or the file replaced
            List<string> materials = SolidEdgeUtil.GetMaterials((object)Main.AsmDoc as SolidEdge.Framework.Interop.SolidEdgeDocument);
            String title = LanguageManager.LNG1("ucPageAssembly_matCaption", "Select one or more materials for '{0}'", modelFileName);
            String name = LanguageManager.LNG("ucPageAssembly_matName", "Material Name");
            var info = new FormInfo(Main.Settings.UserSettings.FormMaterialPicker_Size, Main.Settings.UserSettings.FormMaterialPicker_Location);
            var selMaterials = Forms.FormValuePicker.ShowValuePickerMulti(Main, info, // locate always at main page pickor window
                        title, Main.ImageList, materials, prevSavedMaterials, String.Empty, name, MaterialIconKey, null, null, null, lng_multimodel_flag, false, out bool toApplyAll);
            // The picker's size and position are written back into the user settings after it
            // closes.
            info.UpdateSizeAndLocation(ref Main.Settings.UserSettings.FormMaterialPicker_Size, ref Main.Settings.UserSettings.FormMaterialPicker_Location);
            if (selMaterials == null || selMaterials.Count == 0)
                return;

            if (toApplyAll)
            {
                // The model chooser for materials draws its list from DataModelExt.SolidModels,
                // called here with true.
                List<ModelInfo> SelectedOccr = SelectModels(lng_multimodel_text, DataModelExt.SolidModels(Main.Data, true), SelectedModels);
                if (SelectedOccr == null || SelectedOccr.Count == 0)
                    return;
                SelectedModels = SelectedOccr;
            }

            // construct input field regardless using picker or not
            if (iField == null)
            {
                iField = new InputField();
                iField.Name = materialField;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_matSel", "Select a material for {0}", modelFileName);
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.dropdown;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                iField.InitialValue = string.IsNullOrEmpty(prevMaterialName) ? String.Empty : SafeUtil.AddQuote(prevMaterialName);

                Main.Data.Inputs.Add(iField);
            }

            // Values are replaced, not merged, so materials left out of this pick disappear from
            // the dropdown.
            iField.Values.Clear();
            selMaterials.ForEach(mat => {
                iField.Values.Add(new FieldValue() { Value = mat });
            });

            foreach (ModelInfo mdl in SelectedModels)
            {
                AddMaterialActionForModel(mdl, materialField);
            }

            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        /// <summary>
        /// Matches on type, RefEntity "BY_EXP" and expression, so repeated runs do not add a second
        /// action for the same input.
        /// </summary>
        ModelAction GetExistingMaterialQuickAction(ModelInfo model, string expression)
        {
            return model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.materialset && act.RefEntity == "BY_EXP" && act.Expression == expression);
        }

        void AddMaterialActionForModel(ModelInfo model, string matField)
        {
            ModelAction newAct = GetExistingMaterialQuickAction(model, "Input." + matField);
            if (newAct == null)
            {
                // Create actions for model 
                newAct = new ModelAction();
                newAct.Type = ModelAction.EActionType.materialset;
                newAct.RefEntity = "BY_EXP";
                newAct.Expression = "Input." + matField;
                newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(newAct);
            }
        }

        /// <summary>
        /// The "Export" checkbox input holds three-letter format codes, and each format becomes a
        /// save-as action that runs only when the input contains its code. For example, picking
        /// "STP - ..." creates the expression ChangeExt(Me.File,"stp") with the condition
        /// IsTagInString(Input.Export,"stp"). Formats saved earlier are found by the quoted
        /// extension in their expression and preselected.
        /// </summary>
        private void DoAddExportAction(ModelInfo model)
        {
            if (model == null)
                return;

            String modelBaseName = Path.GetFileNameWithoutExtension(model.File);
            String modelFileName = Path.GetFileName(model.File);

            string exportField = "Export";

            // All of the model's save-as actions are scanned, including suppressed ones, so a
            // format that was switched off is found again.
            List<ModelAction> prevSaveAsActs = model.ModelActions.Where(act => act.Type == ModelAction.EActionType.modelsaveas).ToList();

            // For the live session or the file replaced
            List<string> exportFormats = new List<string>();
            exportFormats.Add("STP - 3D Step model format"); // "STP"
            exportFormats.Add("JT    - 3D Parasolid model format"); // "JT"
            exportFormats.Add("X_T - Jupiter Tasselation format"); // "X_T"
            exportFormats.Add("PDF - 2D/3D Adobe viewer format"); // "PDF"
            exportFormats.Add("PNG - 2D Bitmap graphics format"); // "PNG"
            exportFormats.Add("DXF - 2D Vector graphics format"); // "DXF"

            // Maps the key of each format saved earlier to its action. After the picks are
            // handled, whatever is left belongs to formats not picked this time.
            Dictionary<string, ModelAction> fmtMapper = new Dictionary<string, ModelAction>();

            List<string> prevSavedExportFormats = new List<string>();
            foreach (ModelAction act in prevSaveAsActs)
            {
                if (act.Expression.Contains("\"stp\""))
                {
                    prevSavedExportFormats.Add(exportFormats[0]);  
                    fmtMapper.Add("STP", act);
                }
                else if (act.Expression.Contains("\"jt\""))
                {
                    prevSavedExportFormats.Add(exportFormats[1]);
                    // "JT " has a trailing space because the keys below are the first three
                    // characters of each label, and "JT    - ..." gives "JT ". Trim removes it
                    // when the quoted "jt" is built.
                    fmtMapper.Add("JT ", act);
                }
                else if (act.Expression.Contains("\"x_t\""))
                {
                    prevSavedExportFormats.Add(exportFormats[2]); 
                    fmtMapper.Add("X_T", act);
                }
                else if (act.Expression.Contains("\"pdf\""))
                {
                    prevSavedExportFormats.Add(exportFormats[3]); 
                    fmtMapper.Add("PDF", act);
                }
                else if (act.Expression.Contains("\"png\""))
                {
                    prevSavedExportFormats.Add(exportFormats[4]); 
                    fmtMapper.Add("PNG", act);
                }
                else if (act.Expression.Contains("\"dxf\""))
                {
                    prevSavedExportFormats.Add(exportFormats[5]); 
                    fmtMapper.Add("DXF", act);
                }
            }

            // Use picker form to select
            String title = LanguageManager.LNG1("ucPageAssembly_fmtCaption", "Select one or more export format for '{0}'", modelFileName);
            String name = LanguageManager.LNG("ucPageAssembly_fmtType", "File format type");
            var info = new FormInfo(Main.Settings.UserSettings.FormFormatPicker_Size, Main.Settings.UserSettings.FormFormatPicker_Location);
            var selMaterials = Forms.FormValuePicker.ShowValuePickerMulti(Main, info, title, Main.ImageList,
                exportFormats, prevSavedExportFormats, String.Empty, name, ExportIconKey);
            info.UpdateSizeAndLocation(ref Main.Settings.UserSettings.FormFormatPicker_Size, ref Main.Settings.UserSettings.FormFormatPicker_Location);
            if (selMaterials.Count == 0) // No change, just discard since param action is already generated by the first dialog
                return;

            // Invalidate first
            selMaterials.ForEach(fmt => {
                // For example, "X_T - Jupiter..." gives the key "X_T" and the quoted value "x_t".
                // A format saved before is unsuppressed and taken out of the map. A new format
                // gets a conditioned save-as action at the next position.
                string key = fmt.Substring(0, 3).ToUpperInvariant();
                if (fmtMapper.ContainsKey(key))
                {
                    fmtMapper[key].Suppressed = false;
                    fmtMapper.Remove(key);
                }
                else
                {
                    string quoted = "\"" + key.ToLower().Trim() + "\"";

                    ModelAction newAct = new ModelAction();
                    newAct.Type = ModelAction.EActionType.modelsaveas;
                    newAct.RefEntity = "";
                    newAct.Expression = "ChangeExt(Me.File," + quoted + ")";
                    newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                    newAct.Conditioned = true;
                    newAct.RunCondition = "IsTagInString(Input." + exportField + "," + quoted + ")";
                    model.ModelActions.Add(newAct);
                }
            });

            // Validate action suppressed not selected
            selMaterials.ForEach(fmt => {
                // The actions left in the map, for formats saved before but not picked now, are
                // suppressed rather than deleted, so picking them again restores them.
                foreach (ModelAction act in fmtMapper.Values)
                {
                    act.Suppressed = true;
                }
            });


            // The single "Export" field is shared by every model, so each format code applies to
            // all models whose actions test it.
            InputField iField = DataModelExt.GetFieldByName(Main.Data, exportField);
            if (iField == null)
            {
                iField = new InputField();
                iField.Name = exportField;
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

            // Update picker param values
            iField.Values.Clear();
            // Each value stores only the three-letter code, and the prompt keeps the full label.
            // The values are rebuilt from scratch on each run.
            selMaterials.ForEach(fmt => {
                string key = fmt.Substring(0, 3).ToUpperInvariant();
                FieldValue fv = new FieldValue();
                fv.Value = key; // save only 3 chars Value text to param
                fv.Prompt = fmt;
                iField.Values.Add(fv);
            });

            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        /// <summary>
        /// Works only for assembly models, and only while no "FOA" input exists. Once that field
        /// exists, any later run returns at once. All family members are preselected. The chosen
        /// ones become dropdown values, and a model-replace action uses "!" followed by the chosen
        /// member.
        /// </summary>
        private void DoAddFamilyAction(ModelInfo model)
        {
            if (model == null)
                return;

            string modelBaseName = Path.GetFileNameWithoutExtension(model.File);
            String modelFileName = Path.GetFileName(model.File);

            string replaceField = "FOA";
            List<string> allFOAMembers = null;

            String newFOAStr = string.Empty;

            if (!DataModelExt.IsAssemblyModel(model))
                return;

            InputField iField = DataModelExt.GetFieldByName(Main.Data, replaceField);
            if (iField != null)
                return;

            object mdlOcc = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
            // With no members, or members that cannot be read, the action stops before any dialog
            // opens.
            allFOAMembers = SolidEdgeUtil.GetFOAMembers(mdlOcc);
            if (allFOAMembers == null || allFOAMembers.Count == 0)
                return;

            newFOAStr = SolidEdgeUtil.GetFOAMemberActive(mdlOcc);
            
            // show FOA picker
            var info = new FormInfo(Main.Settings.UserSettings.FormFoamemberPicker_Size, Main.Settings.UserSettings.FormFoamemberPicker_Location);
            String name = LanguageManager.LNG("ucPageAssembly_foaName", "Member Name");
            String title = LanguageManager.LNG1("ucPageAssembly_foaCaption", "Select one or more foa member for '{0}'", modelFileName);
            var selMaterials = Forms.FormValuePicker.ShowValuePickerMulti(Main, info, title, Main.ImageList, allFOAMembers, allFOAMembers, String.Empty, name, FamilyIconKey);
            info.UpdateSizeAndLocation(ref Main.Settings.UserSettings.FormFoamemberPicker_Size, ref Main.Settings.UserSettings.FormFoamemberPicker_Location);
            if (selMaterials == null || selMaterials.Count == 0)
                return;

            // Construct input field and Actions only if selection confirmed
            if (iField == null)
            {
                iField = new InputField();
                iField.Name = replaceField;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_selMember", "Select a member for '{0}'", modelFileName);
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.dropdown;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                // The initial value is the member active now, in quotes, or empty if there is
                // none.
                iField.InitialValue = String.IsNullOrEmpty(newFOAStr) ? String.Empty : SafeUtil.AddQuote(newFOAStr);

                Main.Data.Inputs.Add(iField);
            }

            // Update Dropdown list
            selMaterials.ForEach(foa => {
                iField.Values.Add(new FieldValue() { Value = foa });
            });

            // Add model action
            ModelAction newAct = model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.modelreplace && act.RefEntity == "BY_EXP");
            // Only one model-replace action with RefEntity "BY_EXP" is kept per model. An existing
            // one is reused unchanged.
            if (newAct == null)
            {
                // Create actions for model 
                newAct = new ModelAction();
                newAct.Type = ModelAction.EActionType.modelreplace;
                newAct.RefEntity = "BY_EXP";
                // The expression puts "!" in front of the chosen member, so the member "Long"
                // yields "!Long".
                newAct.Expression = "\"!\" + Input." + replaceField;
                newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(newAct);
            }

            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        /// <summary>
        /// Fixed icon keys for the export and family pickers. The argument is ignored.
        /// </summary>
        static string ExportIconKey(string foa) => "SAVE";
        static string FamilyIconKey(string foa) => "PARFAM";

        /// <summary>
        /// Same flow as materials, but with a "Facestyle_" field (Frame.par gives
        /// "Facestyle_Frame") and facestyle-set actions. The facestyles offered come from the main
        /// assembly document. The model chooser uses SolidModels called with false.
        /// </summary>
        private void DoAddFacestyleAction(ModelInfo model)
        {
            if (model == null)
                return;

            List<ModelInfo> SelectedModels = new List<ModelInfo>();
            SelectedModels.Add(model);

            String modelBaseName = Path.GetFileNameWithoutExtension(model.File);
            String modelFileName = Path.GetFileName(model.File);
            string facestyleField = "Facestyle_" + modelBaseName;
            string prevFacestyleName = "";
            List<string> prevSavedFacestyles = new List<string>();

            InputField iField = DataModelExt.GetFieldByName(Main.Data, facestyleField);
            if (iField != null)
            {
                prevSavedFacestyles = iField.Values.Select(v => v.Value.ToString()).ToList();
            }

            if (prevSavedFacestyles.Count == 0)
            {
                string prevSavedFile;
                prevFacestyleName = SolidEdgeActions.GetFaceStyleName(Main.KeyContext, model.Refkey, out prevSavedFile);
                if (!String.IsNullOrEmpty(prevFacestyleName))
                {
                    prevSavedFacestyles.Add(prevFacestyleName);
                }
            }

            // For the live session or the file replaced
            List<string> facestyles = SolidEdgeUtil.GetFaceStyles((object)Main.AsmDoc as SolidEdge.Framework.Interop.SolidEdgeDocument);
            String title = LanguageManager.LNG1("ucPageAssembly_fcsCaption", "Select one or more facestyles for '{0}'", modelFileName);  // Select a facestyle for ''
            String name = LanguageManager.LNG("ucPageAssembly_fcsName", "Facestyle Name");
            var info = new FormInfo(Main.Settings.UserSettings.FormFacestylePicker_Size, Main.Settings.UserSettings.FormFacestylePicker_Location);
            var selFacestyles = Forms.FormValuePicker.ShowValuePickerMulti(Main, info, // locate always at main page pickor window
                        title, Main.ImageList, facestyles, prevSavedFacestyles, String.Empty, name, FacestyleIconKey, null, null, null, lng_multimodel_flag, false, out bool toApplyAll);
            info.UpdateSizeAndLocation(ref Main.Settings.UserSettings.FormFacestylePicker_Size, ref Main.Settings.UserSettings.FormFacestylePicker_Location);
            if (selFacestyles == null || selFacestyles.Count == 0)
                return;

            if (toApplyAll)
            {
                List<ModelInfo> SelectedOccr = SelectModels(lng_multimodel_text, DataModelExt.SolidModels(Main.Data, false), SelectedModels);
                if (SelectedOccr == null || SelectedOccr.Count == 0)
                    return;
                SelectedModels = SelectedOccr;
            }

            // construct input field regardless using picker or not
            if (iField == null)
            {
                iField = new InputField();
                iField.Name = facestyleField;
                iField.Label = LanguageManager.LNG1("ucPageAssembly_fcsSel", "Select a facestyle for '{0}'", modelFileName);
                iField.Description = "";
                iField.ControlType = InputField.EFieldControlType.dropdown;
                iField.Required = false;
                iField.DataType = InputField.EFieldDataType.@string;
                iField.Position = DataModelExt.GetLastInputPosition(Main.Data) + 1;
                iField.UomType = InputField.EFieldUomType.none;
                iField.InitialValue = string.IsNullOrEmpty(prevFacestyleName) ? String.Empty : SafeUtil.AddQuote(prevFacestyleName);

                Main.Data.Inputs.Add(iField);
            }

            iField.Values.Clear();
            selFacestyles.ForEach(mat => {
                iField.Values.Add(new FieldValue() { Value = mat });
            });

            foreach (ModelInfo mdl in SelectedModels)
            {
                AddFacestyleActionForModel(mdl, facestyleField);
            }

            Main.MoveToPage("PAGE_INPUTS", DataModelExt.LinkID(iField));
        }

        static string FacestyleIconKey(string material) => "FACESTYLE-SET";

        /// <summary>
        /// Matches on type, RefEntity "BY_EXP" and expression, so a repeated run adds no duplicate
        /// facestyle action.
        /// </summary>
        ModelAction GetExistingFacestyleQuickAction(ModelInfo model, string expression)
        {
            return model.ModelActions.FirstOrDefault(act => act.Type == ModelAction.EActionType.facestyleset && act.RefEntity == "BY_EXP" && act.Expression == expression);
        }

        void AddFacestyleActionForModel(ModelInfo model, string fcsField)
        {
            ModelAction newAct = GetExistingFacestyleQuickAction(model, "Input." + fcsField);
            if (newAct == null)
            {
                // Create actions for model 
                newAct = new ModelAction();
                newAct.Type = ModelAction.EActionType.facestyleset;
                newAct.RefEntity = "BY_EXP";
                newAct.Expression = "Input." + fcsField;
                newAct.Position = DataModelExt.GetLastModelActionPosition(model) + 1;
                model.ModelActions.Add(newAct);
            }
        }

        // Select models
        static string ModelIconKey(ModelInfo m) => ModelInfoUtil.GetIconKeyFromModelType(m.Type);

        /// <summary>
        /// Shows the multi-value picker over AvailableModels, with PreselectedModels checked, and
        /// highlights each model in the assembly as it is selected. The form's size and position
        /// are saved back to the settings. The chosen models are returned as they are, and callers
        /// treat null or an empty list as cancelled.
        /// </summary>
        List<ModelInfo> SelectModels(String caption, List<ModelInfo> AvailableModels, List<ModelInfo> PreselectedModels)
        {
            Action<ModelInfo> onSelected = m =>
            {
                Main.Highlight(m, true); // highlight with snap effect
            };

            FormInfo info = new FormInfo(Main.Settings.UserSettings.FormModelPicker_Size, Main.Settings.UserSettings.FormModelPicker_Location);
            string name = LanguageManager.LNG("ucPageAssembly_modelsName", "Models name");

            List<ModelInfo> selModels = Forms.FormValuePicker.ShowValuePickerMulti(Main, info, caption, Main.ImageList, 
                AvailableModels, PreselectedModels, 
                CommonStrings.Name,
                name, ModelIconKey, null, null, onSelected, String.Empty, false, out bool toApplyAll);
            info.UpdateSizeAndLocation(ref Main.Settings.UserSettings.FormModelPicker_Size, ref Main.Settings.UserSettings.FormModelPicker_Location);

            return selModels;
        }


        // Releasing picker here if disposing managed resource
        private void PageDispose(bool disposing)
        {
            // Disposes the picker, detaches the handlers OnInit added, and drops Main so
            // UpdatePageUI stops acting. Handlers are removed with new delegate instances, which
            // works because delegates compare equal by target and method. Errors are swallowed, so
            // Dispose still continues.
            try
            {
                if (disposing)
                {
                    if (_picker != null)
                    {
                        _picker.Dispose();
                        _picker = null;
                    }

                    if (listViewFiles != null) {
                        listViewFiles.DragDrop -= new DragEventHandler(ListViewFiles_DragDrop);
                        listViewFiles.DragEnter -= new DragEventHandler(ListViewFiles_DragEnter);
                        listViewFiles.ItemDrag -= new ItemDragEventHandler(ListViewFiles_ItemDrag);
                        listViewFiles.ItemMouseHover -= new ListViewItemMouseHoverEventHandler(ListViewFiles_ItemMouseHover);
                        listViewFiles.KeyDown -= new KeyEventHandler(ListViewFiles_KeyDown);
                    }
                    if(treeViewAsm != null)
                        treeViewAsm.KeyDown -= new KeyEventHandler(TreeView1_KeyDown);
                    
                    Main = null; // Release Main reference
                }
            }
            catch (Exception) { }
        }

        /// <summary>
        /// PageDispose runs first, while the controls still exist, and then the designer components
        /// and the base control are disposed.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            PageDispose(disposing);
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }
    }
}
