// The wizard's models page (step 4). It lists the
// DataModel's ModelInfos and the selected model's ModelActions, which are added, ordered, deleted
// and edited with each action's own entity and parameter dialogs.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    using GardeFen.DesignConfigAddin.Actions.Interfaces;
    using GardeFen.DesignConfigAddin.Forms;

    /// <summary>
    /// The upper list shows every model of the data model, and selecting one fills the lower list
    /// with its actions in position order. The page keeps no edit state: each tool strip command
    /// acts on SelectedModel and SelectedAction and writes into the ModelAction straight away. It
    /// then refreshes the action's row and marks the document dirty. Texts, icons, editors and menu
    /// entries come from the IRuleAction that Main.Actions gives for the action's type. Without
    /// one, an action shows its raw fields and its entity and expression can't be edited.
    /// </summary>
    public class ucPageModels : UserControl, IWizardPage<MyEdgeBarControl>
    {
        internal readonly ListView listViewModels = new ListView();
        internal readonly ListView listViewActions = new ListView();
        internal readonly ToolStrip toolStripActions = new ToolStrip();
        internal readonly ToolStripDropDownButton tsbAddAction = new ToolStripDropDownButton();
        internal readonly ToolStripButton tsbDeleteAction = new ToolStripButton();
        internal readonly ToolStripButton tsbMoveUp = new ToolStripButton();
        internal readonly ToolStripButton tsbMoveDown = new ToolStripButton();
        internal readonly ToolStripButton tsbEntity = new ToolStripButton();
        internal readonly ToolStripButton tsbParameters = new ToolStripButton();
        internal readonly ToolStripButton tsbProperties = new ToolStripButton();
        internal readonly SplitContainer splitContainer1 = new SplitContainer();

        /// <summary>
        /// Returned as the page description by OnPageInfo until Translate replaces it.
        /// </summary>
        private string lng_pageDesc = "Models";

        /// <summary>
        /// Set by OnInit, which must run before anything else here uses Main.
        /// </summary>
        public MyEdgeBarControl Main { get; private set; }

        public ucPageModels()
        {
            Dock = DockStyle.Fill;
            splitContainer1.Dock = DockStyle.Fill;
            splitContainer1.Orientation = Orientation.Horizontal;
            listViewModels.Dock = DockStyle.Fill;
            listViewModels.View = View.Details;
            listViewModels.FullRowSelect = true;
            listViewModels.HideSelection = false;
            listViewModels.MultiSelect = false;
            listViewModels.Columns.Add(CommonStrings.Name, 150);
            listViewModels.Columns.Add("Type", 80);
            listViewModels.Columns.Add("Actions", 60);
            // Also raised when a model is deselected, which empties the action list until the next
            // model is selected.
            listViewModels.SelectedIndexChanged += (s, e) => FillActionList();

            toolStripActions.GripStyle = ToolStripGripStyle.Hidden;
            tsbAddAction.Text = "+";
            tsbDeleteAction.Text = "-";
            tsbMoveUp.Text = "\u25B2";
            tsbMoveDown.Text = "\u25BC";
            tsbEntity.Text = "Entity";
            tsbParameters.Text = "f(x)";
            tsbProperties.Text = "...";
            // The menu is rebuilt on each opening, so its enabled items follow the current model
            // and licence tier.
            tsbAddAction.DropDownOpening += (s, e) => FillAddActionMenu();
            tsbDeleteAction.Click += (s, e) => DeleteAction(SelectedModel, SelectedAction);
            tsbMoveUp.Click += (s, e) => MoveAction(SelectedModel, SelectedAction, -1);
            tsbMoveDown.Click += (s, e) => MoveAction(SelectedModel, SelectedAction, 1);
            tsbEntity.Click += (s, e) => EditActionEntity(SelectedModel, SelectedAction);
            tsbParameters.Click += (s, e) => EditActionExpression(SelectedModel, SelectedAction);
            tsbProperties.Click += (s, e) => EditActionProperties(SelectedModel, SelectedAction);
            // Gives the drop-down an entry before its first opening; FillAddActionMenu clears it.
            tsbAddAction.DropDownItems.Add("-");
            toolStripActions.Items.AddRange(new ToolStripItem[] { tsbAddAction, tsbDeleteAction, tsbMoveUp, tsbMoveDown, new ToolStripSeparator(), tsbEntity, tsbParameters, tsbProperties });

            listViewActions.Dock = DockStyle.Fill;
            listViewActions.View = View.Details;
            listViewActions.FullRowSelect = true;
            listViewActions.HideSelection = false;
            listViewActions.MultiSelect = false;
            listViewActions.ShowItemToolTips = true;
            listViewActions.Columns.Add("Action", 90);
            listViewActions.Columns.Add("Entity", 120);
            listViewActions.Columns.Add(CommonStrings.Expression, 160);
            // Double-click opens the same editor as the f(x) button.
            listViewActions.DoubleClick += (s, e) => EditActionExpression(SelectedModel, SelectedAction);

            splitContainer1.Panel1.Controls.Add(listViewModels);
            splitContainer1.Panel2.Controls.Add(listViewActions);
            splitContainer1.Panel2.Controls.Add(toolStripActions);
            Controls.Add(splitContainer1);
        }

        public ModelInfo SelectedModel => listViewModels.SelectedItems.Count > 0 ? (ModelInfo)listViewModels.SelectedItems[0].Tag : null;
        /// <summary>
        /// Rows carry their objects in Tag; null when nothing is selected.
        /// </summary>
        public ModelAction SelectedAction => listViewActions.SelectedItems.Count > 0 ? (ModelAction)listViewActions.SelectedItems[0].Tag : null;

        /// <summary>
        /// Null for no action or no Main.Actions; otherwise whatever Main.Actions returns for the
        /// action's type.
        /// </summary>
        private IRuleAction RuleActionOf(ModelAction action) => action == null ? null : Main.Actions?.Get(action.Type);

        private void FillAddActionMenu()
        {
            // Cleared first; with no model selected or no action registry the menu stays empty.
            tsbAddAction.DropDownItems.Clear();
            ModelInfo model = SelectedModel;
            if (model == null || Main.Actions == null)
                return;
            foreach (IRuleAction ra in Main.Actions.OrderedRuleActions)
            {
                // Copied into a local for the click handler, which adds to the model selected at
                // click time.
                var type = ra.ActionEnumType;
                var item = new ToolStripMenuItem(ra.MenuName, Main.ImageList?.Images[ra.IconKey], (s, e) => AddAction(SelectedModel, type));
                // An entry is enabled only when the action is licensed for the tier and enabled
                // for this model.
                item.Enabled = ra.IsActionLicensed(Main.TierLevel0Based) && ra.IsActionEnabled(model, Main.TierLevel0Based);
                tsbAddAction.DropDownItems.Add(item);
            }
        }

        /// <summary>Adds an action of <paramref name="type"/> last in the model's actions; null when the action refuses it.</summary>
        public ModelAction AddAction(ModelInfo model, ModelAction.EActionType type)
        {
            if (model == null)
                return null;
            var action = new ModelAction
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Type = type,
                Position = model.GetLastModelActionPosition() + 1,
            };
            // The rule action stamps its version and may refuse the new action in
            // BeforeNewRuleAction, in which case nothing is added. With no rule action, the action
            // is added without a version.
            IRuleAction ra = Main.Actions?.Get(type);
            if (ra != null)
            {
                action.Version = ra.ActionVersion;
                if (!ra.BeforeNewRuleAction(action))
                    return null;
            }
            model.ModelActions.Add(action);
            // FillModelList refreshes the action count and reselects the model, whose selection
            // event refills the action list. The new action's row therefore exists when
            // SelectAction looks for it.
            FillModelList();
            SelectModel(model);
            SelectAction(action);
            Main.MarkDocumentAsDirty();
            return action;
        }

        public void DeleteAction(ModelInfo model, ModelAction action)
        {
            if (model == null || action == null)
                return;
            // The other actions keep their positions, gaps included; MoveAction renumbers before
            // it swaps.
            model.ModelActions.Remove(action);
            FillModelList();
            SelectModel(model);
            Main.MarkDocumentAsDirty();
        }

        /// <summary>Swaps the action's position with its neighbour before (-1) or after (+1).</summary>
        public void MoveAction(ModelInfo model, ModelAction action, int step)
        {
            if (model == null || action == null)
                return;
            // Renumbers 1..n in the current order first. Positions 2, 5, 9 become 1, 2, 3, and
            // moving the last up (-1) gives it 2 and its neighbour 3.
            List<ModelAction> ordered = model.OrderedActions();
            for (int i = 0; i < ordered.Count; i++)
                ordered[i].Position = i + 1;
            int idx = ordered.IndexOf(action);
            int to = idx + step;
            // Moving the first action up, moving the last down or moving an action not in the
            // model does nothing.
            if (idx < 0 || to < 0 || to >= ordered.Count)
                return;
            int pos = ordered[to].Position;
            ordered[to].Position = action.Position;
            action.Position = pos;
            // Only the action list is rebuilt, because the model row's count is unchanged.
            FillActionList();
            SelectAction(action);
            Main.MarkDocumentAsDirty();
        }

        /// <summary>The action's entity picker (variable, property…); true when the entity changed. A list-type entity (feature, model, material…) is chosen in its drop-down list over the action's Entity cell and taken when chosen.</summary>
        public bool EditActionEntity(ModelInfo model, ModelAction action)
        {
            // Nothing happens without a model, an action or its rule action.
            IRuleAction ra = RuleActionOf(action);
            if (model == null || ra == null)
                return false;
            // The rule action decides which control edits its entity; no control means there is
            // nothing to edit.
            Control ctl = ra.RefEntityCreateControl(model, action, action.RefEntity);
            if (ctl == null)
                return false;
            // A control handled by its button gives its result now. A combo box is opened in place
            // and its choice is taken later by its own events, so this returns false for it.
            if (ra.RefEntityButtonClickEvent(ctl, model))
                return TakeEntity(ra, ctl, action);
            if (ctl is ComboBox combo)
                ShowEntityList(ra, combo, action);
            return false;
        }

        /// <summary>The entity control's value through the action's RefEntityAfterCellEdit, which either returns it or sets the action itself; true when the entity changed.</summary>
        private bool TakeEntity(IRuleAction ra, Control ctl, ModelAction action)
        {
            // There are three outcomes. If RefEntityAfterCellEdit returns true, its possibly
            // rewritten text becomes the entity. If it returns false but changed RefEntity itself,
            // that still counts as a change. If it returns false and RefEntity is unchanged,
            // nothing changed.
            string old = action.RefEntity, text = ctl.Text;
            if (ra.RefEntityAfterCellEdit(ctl, action, ref text))
                action.RefEntity = text;
            else if (action.RefEntity == old)
                return false;
            UpdateActionItem(action);
            Main.MarkDocumentAsDirty();
            return true;
        }

        /// <summary>Opens <paramref name="combo"/> over the action's Entity cell; each choice in it is taken, and it goes when hidden or left.</summary>
        private void ShowEntityList(IRuleAction ra, ComboBox combo, ModelAction action)
        {
            // The combo box is placed over the action's row, so nothing opens when the action has
            // no row.
            ListViewItem lvi = listViewActions.Items.Cast<ListViewItem>().FirstOrDefault(i => i.Tag == action);
            if (lvi == null)
                return;
            // SubItems[1] is the Entity column.
            combo.Bounds = lvi.SubItems[1].Bounds;
            // Every change of selection is taken, not only the last one.
            combo.SelectedIndexChanged += (s, e) => TakeEntity(ra, combo, action);
            // Hiding removes the combo box from the list view, and losing focus hides it, so
            // leaving the combo box ends the edit.
            combo.VisibleChanged += (s, e) => { if (!combo.Visible) listViewActions.Controls.Remove(combo); };
            combo.Leave += (s, e) => combo.Visible = false;
            // Added to the list view before Focus and DroppedDown, so both act on a control that
            // is shown.
            listViewActions.Controls.Add(combo);
            combo.BringToFront();
            combo.Focus();
            combo.DroppedDown = true;
        }

        /// <summary>The action's expression editor or parameter dialog; true when the action changed.</summary>
        public bool EditActionExpression(ModelInfo model, ModelAction action)
        {
            // Nothing happens without a model, an action or its rule action.
            IRuleAction ra = RuleActionOf(action);
            if (model == null || ra == null)
                return false;
            Control ctl = ra.ExpressionCreateControl(model, action, action.Expression);
            // The editor must exist and report a change through ExpressionButtonClickEvent;
            // otherwise the action is left as it was.
            if (ctl == null || !ra.ExpressionButtonClickEvent(ctl, model, action))
                return false;
            string text = ctl.Text;
            // When ExpressionAfterCellEdit returns false the text is not stored, but the row is
            // still refreshed and the document marked dirty.
            if (ra.ExpressionAfterCellEdit(ctl, action, ref text))
                action.Expression = text;
            UpdateActionItem(action);
            Main.MarkDocumentAsDirty();
            return true;
        }

        /// <summary>The action's run properties (suppressed, deferred, condition, tags…).</summary>
        public bool EditActionProperties(ModelInfo model, ModelAction action)
        {
            if (model == null || action == null)
                return false;
            // Only OK counts as a change. The dialog receives the action by reference, along with
            // the user settings.
            if (FormActionTags.EditModelActionProperties(Main.Window, Main.Settings?.UserSettings, Main, model, ref action) != DialogResult.OK)
                return false;
            UpdateActionItem(action);
            Main.MarkDocumentAsDirty();
            return true;
        }

        /// <summary>
        /// Matches rows by reference, so a null or unlisted model selects nothing.
        /// </summary>
        public void SelectModel(ModelInfo model)
        {
            foreach (ListViewItem lvi in listViewModels.Items)
            {
                if (lvi.Tag == model)
                {
                    lvi.Selected = true;
                    lvi.EnsureVisible();
                    return;
                }
            }
        }

        public void SelectAction(ModelAction action)
        {
            foreach (ListViewItem lvi in listViewActions.Items)
            {
                if (lvi.Tag == action)
                {
                    lvi.Selected = true;
                    lvi.EnsureVisible();
                    return;
                }
            }
        }

        private void FillModelList()
        {
            // Read before Clear drops the rows.
            ModelInfo sel = SelectedModel;
            listViewModels.BeginUpdate();
            listViewModels.Items.Clear();
            foreach (ModelInfo model in Main.Data.AllModels())
            {
                var lvi = new ListViewItem(new[] { model.Name, model.Type.ToString(), model.ModelActions.Count.ToString() }) { Tag = model };
                listViewModels.Items.Add(lvi);
            }
            listViewModels.EndUpdate();
            // The selection is restored by reference, and reselecting raises the event that
            // refills the actions. With nothing selected no event follows, so the actions are
            // refilled directly, which empties them.
            if (sel != null)
                SelectModel(sel);
            else
                FillActionList();
        }

        /// <summary>
        /// Returns the Action, Entity and Expression column texts. The name is indented two spaces
        /// per Indent level, with negatives counting as zero, so Indent 2 gives four spaces.
        /// Without a rule action the type name, RefEntityUI and Expression are shown, and nulls
        /// become empty strings.
        /// </summary>
        private string[] ActionTexts(ModelAction action)
        {
            IRuleAction ra = RuleActionOf(action);
            string name = ra?.ShortName ?? action.Type.ToString();
            string entity = ra != null ? ra.RefEntityAspectGetter(action) : action.RefEntityUI();
            string expr = ra != null ? ra.ExpressionAspectGetter(action) : action.Expression;
            return new[] { new string(' ', Math.Max(0, action.Indent) * 2) + name, entity ?? "", expr ?? "" };
        }

        private void UpdateActionItem(ModelAction action)
        {
            foreach (ListViewItem lvi in listViewActions.Items)
            {
                if (lvi.Tag != action)
                    continue;
                string[] texts = ActionTexts(action);
                for (int i = 0; i < texts.Length; i++)
                    lvi.SubItems[i].Text = texts[i];
                // Suppressed actions are greyed, and others take the list's own colour, which
                // undoes an earlier greying.
                lvi.ForeColor = action.Suppressed ? SystemColors.GrayText : listViewActions.ForeColor;
            }
        }

        private void FillActionList()
        {
            listViewActions.BeginUpdate();
            listViewActions.Items.Clear();
            ModelInfo model = SelectedModel;
            if (model != null)
            {
                foreach (ModelAction action in model.OrderedActions())
                {
                    // The icon key comes from the rule action and points into the image list set
                    // by OnInit; an action without a rule action gets no key.
                    var lvi = new ListViewItem(ActionTexts(action)) { Tag = action, ImageKey = RuleActionOf(action)?.IconKey };
                    if (action.Suppressed)
                        lvi.ForeColor = SystemColors.GrayText;
                    listViewActions.Items.Add(lvi);
                }
            }
            listViewActions.EndUpdate();
        }

        /// <summary>Selects the model and action a link id (ModelAction.LinkID) names.</summary>
        private bool GoToActionLink(string linkId)
        {
            if (string.IsNullOrEmpty(linkId))
                return false;
            // Models are searched in AllModels order and the first matching action wins. The link
            // is compared with the model-qualified link id, the plain link id and the raw ID.
            foreach (ModelInfo model in Main.Data.AllModels())
            {
                ModelAction action = model.ModelActions.FirstOrDefault(a => a.LinkID(model) == linkId || a.LinkID() == linkId || a.ID == linkId);
                if (action == null)
                    continue;
                SelectModel(model);
                SelectAction(action);
                return true;
            }
            // When no action matches, a model whose own link id matches is selected instead. The
            // result tells whether anything was selected.
            ModelInfo m = Main.Data.AllModels().FirstOrDefault(x => x.LinkID() == linkId);
            if (m != null)
                SelectModel(m);
            return m != null;
        }

        #region IWizardPage

        public void OnInit(MyEdgeBarControl state)
        {
            Main = state;
            // Action icons are drawn from the shared image list.
            listViewActions.SmallImageList = Main.ImageList;
            Translate();
            // A saved distance of zero or less leaves the default layout.
            if (Main.Settings?.UserSettings != null && Main.Settings.UserSettings.ActionSplitter > 0)
                splitContainer1.SplitterDistance = Main.Settings.UserSettings.ActionSplitter;
        }

        private void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPageModels_pageDesc", "Models and actions");
            tsbAddAction.ToolTipText = LanguageManager.LNG("ucPageModels_addAction", "Add action");
            tsbDeleteAction.ToolTipText = LanguageManager.LNG("ucPageModels_deleteAction", "Delete action");
            tsbProperties.ToolTipText = LanguageManager.LNG("ucPageModels_actionProperties", "Action properties");
        }

        /// <summary>Options may name an action or model by link id (the player's links, the debugger).</summary>
        public void OnEnterPage(string options)
        {
            FillModelList();
            // The first model is selected when none is, so the lower list isn't empty; a link in
            // the options then overrides that choice.
            if (listViewModels.SelectedItems.Count == 0 && listViewModels.Items.Count > 0)
                listViewModels.Items[0].Selected = true;
            GoToActionLink(options);
        }

        public void OnLeavePage()
        {
            // Only the splitter is stored, because the edits are already in the data.
            if (Main.Settings?.UserSettings != null)
                Main.Settings.UserSettings.ActionSplitter = splitContainer1.SplitterDistance;
        }

        public void OnReloadPage() { FillModelList(); }

        public void OnClearPage()
        {
            listViewActions.Items.Clear();
            listViewModels.Items.Clear();
        }

        public void OnLockPage(bool value) { Enabled = !value; }
        public void OnTranslatePage() { Translate(); }
        public void OnThemeChange() { }
        /// <summary>
        /// Nothing to write back: every command writes into its action as it runs.
        /// </summary>
        public void OnBeforeSave() { }

        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = false;
            info.CanSearch = false;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.CanNotify = true;
            info.PageDesc = lng_pageDesc;
        }

        public void OnSearchNext(string text) { }
        public void OnHelp() { HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2004"); }
        public void OnLicenseChange() { }

        /// <summary>"DEBUGGER_STEP": the player's debugger reached the action of the link id given.</summary>
        public void OnNotifyPage(string eventName, object eventArg)
        {
            // Any other event is ignored. An argument that isn't a string becomes null, for which
            // GoToActionLink returns false.
            if (eventName == "DEBUGGER_STEP")
                GoToActionLink(eventArg as string);
        }

        #endregion
    }
}
