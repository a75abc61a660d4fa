// The wizard's rules page (step 3). It lists the DataModel's RuleItems and edits the selected
// one in the panel of its rule type.
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;

using GardeFen.Managers;

namespace GardeFen.DesignConfigAddin.WizardPages
{
    using GardeFen.DesignConfigAddin.Panels;
    using GardeFen.DesignConfigAddin.Panels.Interfaces;

    public class ucPageRules : UserControl, IWizardPage<MyEdgeBarControl>
    {
        /// <summary>Where the rules page's search found the text: the rule, its part and, for a table, the condition row and column.</summary>
        public class RuleSearchItemFound
        {
            public enum E_RuleSearchTarget { Name, SimpleExp, PropName, VarName, Condition }

            public RuleItem Rule;
            public E_RuleSearchTarget eTarget;
            /// <summary>GetHashCode() of the condition row found (the panels look the row up by it).</summary>
            public int CondID;
            /// <summary>Column of the row's value found; -1 for the row's expression.</summary>
            public int ColIdx = -1;
        }

        internal readonly ToolStrip toolStripRules = new ToolStrip();
        internal readonly ToolStripDropDownButton tsbAddRule = new ToolStripDropDownButton();
        internal readonly ToolStripButton tsbDeleteRule = new ToolStripButton();
        internal readonly ListView listViewRules = new ListView();
        internal readonly SplitContainer splitContainer1 = new SplitContainer();
        internal readonly Panel panelRule = new Panel();

        private readonly Dictionary<RuleItem.ERuleType, UserControl> _panels = new Dictionary<RuleItem.ERuleType, UserControl>();
        private RuleItem _editRule;
        private IRulePanel _editPanel;
        private string _lastSearch;
        private int _lastSearchIdx = -1;
        private string lng_pageDesc = "Rules";

        public MyEdgeBarControl Main { get; private set; }

        /// <summary>
        /// Builds the page in code: the list and its toolbar go in the splitter's upper half and
        /// the rule panels' host in the lower half, and choosing a rule in the list opens it for
        /// editing.
        /// </summary>
        public ucPageRules()
        {
            Dock = DockStyle.Fill;
            splitContainer1.Dock = DockStyle.Fill;
            splitContainer1.Orientation = Orientation.Horizontal;
            toolStripRules.GripStyle = ToolStripGripStyle.Hidden;
            tsbAddRule.Text = "+";
            tsbDeleteRule.Text = "-";
            // The "-" button deletes whatever row is selected; DeleteRule does nothing when no row
            // is selected.
            tsbDeleteRule.Click += (s, e) => DeleteRule(SelectedRule);
            // Puts one item per rule type into the "+" drop-down, so a new value of ERuleType
            // shows up in the menu without further code here.
            foreach (RuleItem.ERuleType rt in Enum.GetValues(typeof(RuleItem.ERuleType)))
            {
                // Each item's handler gets its own copy of the type, so each item adds the rule
                // type it is labelled with.
                var type = rt;
                tsbAddRule.DropDownItems.Add(rt.ToString(), null, (s, e) => AddRule(type));
            }
            toolStripRules.Items.Add(tsbAddRule);
            toolStripRules.Items.Add(tsbDeleteRule);
            listViewRules.Dock = DockStyle.Fill;
            listViewRules.View = View.Details;
            listViewRules.FullRowSelect = true;
            listViewRules.HideSelection = false;
            // With MultiSelect off, at most one row is selected, which SelectedRule and EditRule
            // rely on.
            listViewRules.MultiSelect = false;
            listViewRules.Columns.Add("Rule", 120);
            listViewRules.Columns.Add("Type", 80);
            listViewRules.Columns.Add("Description", 200);
            // Selecting a row is what opens a rule: EditRule ends the rule that was open and shows
            // the new rule's panel.
            listViewRules.SelectedIndexChanged += (s, e) => EditRule(SelectedRule);
            panelRule.Dock = DockStyle.Fill;
            panelRule.AutoScroll = true;
            splitContainer1.Panel1.Controls.Add(listViewRules);
            splitContainer1.Panel1.Controls.Add(toolStripRules);
            splitContainer1.Panel2.Controls.Add(panelRule);
            Controls.Add(splitContainer1);
        }

        /// <summary>
        /// The RuleItem kept in the selected row's Tag, or null when no row is selected.
        /// </summary>
        public RuleItem SelectedRule => listViewRules.SelectedItems.Count > 0 ? (RuleItem)listViewRules.SelectedItems[0].Tag : null;

        /// <summary>The panel that edits rules of <paramref name="ruleType"/>, made on first use.</summary>
        internal UserControl GetRulePanel(RuleItem.ERuleType ruleType)
        {
            // Panels are cached per rule type, so every rule of one type shares one panel instance
            // and OnInit runs once for it.
            if (_panels.TryGetValue(ruleType, out UserControl pnl))
                return pnl;
            switch (ruleType)
            {
                case RuleItem.ERuleType.expression: { var p = new pnlExpressionRule(); p.OnInit(Main); pnl = p; } break;
                case RuleItem.ERuleType.condtable: { var p = new pnlConditionTable(); p.OnInit(Main); pnl = p; } break;
                case RuleItem.ERuleType.truthtable: { var p = new pnlTruthNodeTable(); p.OnInit(Main); pnl = p; } break;
                case RuleItem.ERuleType.varbinding: { var p = new pnlVariableRule(); p.OnInit(Main); pnl = p; } break;
                case RuleItem.ERuleType.propbinding: { var p = new pnlPropertyRule(); p.OnInit(Main); pnl = p; } break;
                case RuleItem.ERuleType.renamerule: { var p = new pnlRenameRule(); p.OnInit(Main); pnl = p; } break;
                // A rule type with no panel case returns null; EditRule then leaves the rule open
                // with no panel shown.
                default: return null;
            }
            pnl.Dock = DockStyle.Fill;
            // All cached panels are docked in panelRule on top of each other; a panel stays hidden
            // until EditRule shows it and brings it to the front.
            pnl.Visible = false;
            panelRule.Controls.Add(pnl);
            _panels[ruleType] = pnl;
            return pnl;
        }

        /// <summary>Adds a rule of <paramref name="ruleType"/> under a new unique name and opens it.</summary>
        public RuleItem AddRule(RuleItem.ERuleType ruleType)
        {
            // Saves the open rule's edits before the new rule is added and selected.
            EndEditRule();
            var rule = new RuleItem
            {
                Name = Main.Data.CreateUniqueRuleName(ruleType),
                RuleType = ruleType,
                DataType = InputField.EFieldDataType.@double,
            };
            // The type of a new rule's value depends on its kind: string for rename and property
            // rules, boolean for condition tables, double for all others.
            if (ruleType == RuleItem.ERuleType.renamerule || ruleType == RuleItem.ERuleType.propbinding)
                rule.DataType = InputField.EFieldDataType.@string;
            else if (ruleType == RuleItem.ERuleType.condtable)
                rule.DataType = InputField.EFieldDataType.boolean;
            Main.Data.Rules.Add(rule);
            // EndEditRule has already cleared _editRule, so the rebuilt list has no selection;
            // SelectRule then selects the new row, which opens it through the list's selection
            // event.
            FillRuleList();
            SelectRule(rule);
            Main.MarkDocumentAsDirty();
            return rule;
        }

        public void DeleteRule(RuleItem rule)
        {
            if (rule == null)
                return;
            // The rule is being removed, so the open panel's edits are dropped rather than written
            // back.
            EndEditRule(false);
            Main.Data.Rules.Remove(rule);
            FillRuleList();
            Main.MarkDocumentAsDirty();
        }

        public void SelectRule(RuleItem rule)
        {
            foreach (ListViewItem lvi in listViewRules.Items)
            {
                // Matches on the object itself, not the name; a rule missing from the list is
                // ignored and the selection stays as it was.
                if (lvi.Tag == rule)
                {
                    lvi.Selected = true;
                    lvi.EnsureVisible();
                    return;
                }
            }
        }

        private void EditRule(RuleItem rule)
        {
            // Returns early when the rule is already open, so selecting the same rule again
            // neither saves nor reloads its panel.
            if (rule == _editRule)
                return;
            EndEditRule();
            _editRule = rule;
            if (rule == null)
                return;
            UserControl pnl = GetRulePanel(rule.RuleType);
            if (pnl == null)
                return;
            _editPanel = (IRulePanel)pnl;
            // The panel loads the rule's values before it is made visible.
            _editPanel.OnStartEditRule(rule);
            pnl.Visible = true;
            pnl.BringToFront();
        }

        /// <summary>The open rule's panel writes its edits back to the rule (or drops them) and is hidden.</summary>
        private void EndEditRule(bool save = true)
        {
            if (_editPanel != null)
            {
                // When save is false, the panel's unsaved edits are dropped and the rule keeps its
                // old values.
                if (save)
                    _editPanel.OnEndEditRule();
                ((Control)_editPanel).Visible = false;
            }
            _editPanel = null;
            _editRule = null;
        }

        private void FillRuleList()
        {
            // Keeps the open rule selected after the rows are rebuilt, as long as it is still in
            // the DataModel.
            RuleItem sel = _editRule;
            listViewRules.BeginUpdate();
            listViewRules.Items.Clear();
            foreach (RuleItem rule in Main.Data.Rules)
            {
                // The columns are the name, the type and the DataModel's generated description,
                // and the Tag holds the RuleItem that SelectedRule reads back.
                var lvi = new ListViewItem(new[] { rule.Name, rule.RuleType.ToString(), Main.Data.GlobalRuleAutoDescription(rule.Name) }) { Tag = rule };
                listViewRules.Items.Add(lvi);
                if (rule == sel)
                    lvi.Selected = true;
            }
            listViewRules.EndUpdate();
        }

        /// <summary>Refreshes the rule texts without leaving the open rule.</summary>
        private void RefreshRuleList()
        {
            // Changes only the row texts and does not clear the rows, so the selection and the
            // open panel stay as they are.
            foreach (ListViewItem lvi in listViewRules.Items)
            {
                var rule = (RuleItem)lvi.Tag;
                lvi.SubItems[0].Text = rule.Name;
                lvi.SubItems[1].Text = rule.RuleType.ToString();
                lvi.SubItems[2].Text = Main.Data.GlobalRuleAutoDescription(rule.Name);
            }
        }

        /// <summary>Every place of the rules where <paramref name="text"/> is found, in list order.</summary>
        internal List<RuleSearchItemFound> FindInRules(string text)
        {
            var found = new List<RuleSearchItemFound>();
            if (string.IsNullOrEmpty(text))
                return found;
            // The test is a case-insensitive substring match; null or empty fields never match.
            Func<string, bool> has = s => !string.IsNullOrEmpty(s) && s.IndexOf(text, StringComparison.OrdinalIgnoreCase) >= 0;
            foreach (RuleItem rule in Main.Data.Rules)
            {
                if (has(rule.Name))
                    found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.Name });
                if (has(rule.SimpleExp))
                    found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.SimpleExp });
                if (has(rule.PropRef))
                    found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.PropName });
                if (has(rule.VarRef))
                    found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.VarName });
                // Rules with no condition list are searched as if their list were empty.
                foreach (ConditionRow row in rule.Conditions ?? new List<ConditionRow>())
                {
                    // A match in a row's expression or name is added once, with ColIdx left at -1;
                    // each column holding the text then adds its own entry with its index.
                    if (has(row.Expression) || has(row.Name))
                        found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.Condition, CondID = row.GetHashCode() });
                    var cols = row.Columns ?? new List<string>();
                    for (int i = 0; i < cols.Count; i++)
                        if (has(cols[i]))
                            found.Add(new RuleSearchItemFound { Rule = rule, eTarget = RuleSearchItemFound.E_RuleSearchTarget.Condition, CondID = row.GetHashCode(), ColIdx = i });
                }
            }
            return found;
        }

        /// <summary>Goes to the next place holding <paramref name="text"/> and has the rule's panel select it.</summary>
        private void DoSearchNext(string text)
        {
            // The list of matches is rebuilt on every call, so the index below refers to the
            // current state of the rules.
            List<RuleSearchItemFound> found = FindInRules(text);
            if (found.Count == 0)
            {
                System.Media.SystemSounds.Beep.Play();
                return;
            }
            // A new search text (compared without case) starts again at the first match.
            if (!string.Equals(text, _lastSearch, StringComparison.OrdinalIgnoreCase))
                _lastSearchIdx = -1;
            _lastSearch = text;
            // Moves forward and wraps around: with three matches, repeated calls visit 0, 1, 2, 0.
            _lastSearchIdx = (_lastSearchIdx + 1) % found.Count;
            RuleSearchItemFound item = found[_lastSearchIdx];
            SelectRule(item.Rule);
            // The list's selection event usually opens the rule already; EditRule then returns
            // early, and this call makes sure _editPanel is the rule's panel before the switch.
            EditRule(item.Rule);
            // OnSelectText is called on each concrete panel type, because the IRulePanel view of
            // the panel is not used for it here.
            switch (_editPanel)
            {
                case pnlExpressionRule p: p.OnSelectText(item, text); break;
                case pnlConditionTable p: p.OnSelectText(item, text); break;
                case pnlTruthNodeTable p: p.OnSelectText(item, text); break;
                case pnlVariableRule p: p.OnSelectText(item, text); break;
                case pnlPropertyRule p: p.OnSelectText(item, text); break;
                case pnlRenameRule p: p.OnSelectText(item, text); break;
            }
        }

        #region IWizardPage

        public void OnInit(MyEdgeBarControl state)
        {
            Main = state;
            Translate();
            // The saved splitter position is applied only when it is positive, so the designer's
            // default stays until a position has been stored.
            if (Main.Settings?.UserSettings != null && Main.Settings.UserSettings.RulesSplitter > 0)
                splitContainer1.SplitterDistance = Main.Settings.UserSettings.RulesSplitter;
        }

        private void Translate()
        {
            lng_pageDesc = LanguageManager.LNG("ucPageRules_pageDesc", "Rules");
            tsbAddRule.ToolTipText = LanguageManager.LNG("ucPageRules_addRule", "Add rule");
            tsbDeleteRule.ToolTipText = LanguageManager.LNG("ucPageRules_deleteRule", "Delete rule");
        }

        public void OnEnterPage(string options)
        {
            FillRuleList();
            // options names the rule to open, matched by LinkID or by name; the first matching
            // rule in list order wins.
            if (!string.IsNullOrEmpty(options))
            {
                RuleItem rule = Main.Data.Rules.FirstOrDefault(r => r.LinkID() == options || r.Name == options);
                if (rule != null)
                    SelectRule(rule);
            }
        }

        public void OnLeavePage()
        {
            // Leaving the page saves the open rule and stores the splitter position for the next
            // OnInit.
            EndEditRule();
            if (Main.Settings?.UserSettings != null)
                Main.Settings.UserSettings.RulesSplitter = splitContainer1.SplitterDistance;
        }

        public void OnReloadPage()
        {
            // Reload drops unsaved panel edits and then rebuilds the rows from the DataModel.
            EndEditRule(false);
            FillRuleList();
        }

        public void OnClearPage()
        {
            EndEditRule(false);
            // Clears the rows only; the DataModel's rules are left unchanged.
            listViewRules.Items.Clear();
        }

        /// <summary>
        /// Locking disables the whole control, including the list, the toolbar and the open panel.
        /// </summary>
        public void OnLockPage(bool value) { Enabled = !value; }
        public void OnTranslatePage() { Translate(); }
        public void OnThemeChange() { }

        public void OnBeforeSave()
        {
            // Writes the open panel's edits to its rule before saving, without closing the panel.
            _editPanel?.OnEndEditRule();
        }

        public void OnPageInfo(ref PageInfo info)
        {
            info.CanActivate = true;
            info.CanSave = true;
            info.CanSearch = true;
            info.CanTranslate = true;
            info.CanReload = true;
            info.CanHelp = true;
            info.CanNotify = true;
            info.PageDesc = lng_pageDesc;
        }

        public void OnSearchNext(string text) { DoSearchNext(text); }

        /// <summary>
        /// Opens the shared help file at the topic id used for this page.
        /// </summary>
        public void OnHelp() { HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2003"); }

        public void OnLicenseChange() { }

        /// <summary>"REFRESH": a panel saved its rule; the list shows the new texts.</summary>
        public void OnNotifyPage(string eventName, object eventArg)
        {
            // Any other event name is ignored.
            if (eventName == "REFRESH")
                RefreshRuleList();
        }

        #endregion
    }
}
