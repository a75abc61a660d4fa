/*
 * Edits one truth-table rule as a grid: a name box above a list whose rows are the rule's IN and
 * OUT ConditionRow objects, each showing a name, an expression and value columns C1 to Cn. OnInit
 * must run first to supply Main; OnStartEditRule then stores the rule with a cloned backup, and
 * LoadRule fills the name box and the grid. Cell edits write straight into the ConditionRow
 * objects through column getters and putters, so SaveRule, called on leave, before save and at end
 * of edit, mainly handles renames and notifies the rules page. An Excel round trip rebuilds the
 * conditions from an edited sheet on a worker task. _selectedRow and _selectedCol, shared by
 * search and cell formatting, mark one highlighted cell.
 */
namespace GardeFen.DesignConfigAddin.Panels
{
  using static GardeFen.DesignConfigAddin.InputField;

  using GardeFen.DesignConfigAddin.Panels.Interfaces;
  using static GardeFen.DesignConfigAddin.WizardPages.ucPageRules;
  using GardeFen.Managers;
  using GardeFen.VisualBasic.Utility;

  using System;
  using System.Collections.Generic;
  using System.Drawing;
  using System.IO;
  using System.Linq;
  using System.Threading.Tasks;
  using System.Windows.Forms;

  public partial class pnlTruthNodeTable : UserControl, IRulePanel
  {
    /// <summary>
    /// One-based row of the cell highlighted after a search hit; with 0, RowIndex - 1 is -1, so
    /// ListViewConditions_FormatCell highlights nothing.
    /// </summary>
    private int _selectedRow = 0;
    /// <summary>
    /// One-based grid column index of the highlighted cell; 0 likewise disables the highlight.
    /// </summary>
    private int _selectedCol = 0;

    /// <summary>
    /// Reapplies every user-visible caption from the language manager; called from OnInit and again
    /// on page translation.
    /// </summary>
    private void Translate()
    {
      toolTip1.SetToolTip(btnHelp, CommonStrings.Help);

      this.lblTruthTable.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_lblTruthTable", "Truth Table Rule");

      this.tsbAddRow.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_tsbAddRow", "Add Row");
      this.tsbAddColumn.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_tsbAddColumn", "Add Column");
      this.tsbDelColumn.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_tsbDelColumn", "Delete Column");
      this.tsbDelRow.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_tsbDelRow", "Delete Row");
      this.tsbEditExcel.Text = GardeFen.Managers.LanguageManager.LNG("pnlTruthNodeTable_tsbEditExcel", "Edit in Excel");

      // Del Row, Del Column and Edit in Excel display only an image, so the translated text
      // reaches the user through these tooltips.
      this.tsbAddRow.ToolTipText = this.tsbAddRow.Text;
      this.tsbAddColumn.ToolTipText = this.tsbAddColumn.Text;
      this.tsbDelColumn.ToolTipText = this.tsbDelColumn.Text;
      this.tsbDelRow.ToolTipText = this.tsbDelRow.Text;
      this.tsbEditExcel.ToolTipText = this.tsbEditExcel.Text;

      olvColName.Text = CommonStrings.Name;
      olvColExp.Text = CommonStrings.Expression;
    }

    public pnlTruthNodeTable()
    {
      this.InitializeComponent();

      // Custom renderer with a transparent colour for the condition toolbar.
      toolStripConditions.Renderer = new UIUtil.ToolStripRendererEx(Color.Transparent);

      this.tsbAddRow.Click += new EventHandler(this.TsbAddRow_Click);
      this.tsbDelRow.Click += new EventHandler(this.TsbDelRow_Click);
      this.tsbAddColumn.Click += new EventHandler(this.TsbAddColumn_Click);
      this.tsbDelColumn.Click += new EventHandler(this.TsbDelColumn_Click);
      this.tsbEditExcel.Click += new EventHandler(this.TsbEditExcel_Click);

      // Commit handler for the rule name: the text is turned into a variable name and rejected if
      // another rule object already owns it, in which case the last saved name is put back.
      UIUtil.TextBoxEditCommit(this.tbRuleName, tb =>
      {
        // SetRuleName writes tbRuleName itself and sets lockEvents, so this guard keeps that write
        // from coming back here as a new commit.
        if (lockEvents)
          return;
        var thisRuleName = RuleUtil.Variabilize(tb.Text);
        var duplicatedRule = Main.Data.GetRuleByName(thisRuleName);
        if ((duplicatedRule != null) && !object.ReferenceEquals(duplicatedRule, thisRule))
        {
          UIUtil.ShowWarningDialog(this, string.Format(CommonStrings.DuplicatedRule, thisRuleName));
          this.SetRuleName(thisRule.Name);
        }
        else
          this.SetRuleName(thisRuleName);
      });

      this.listViewConditions.SelectedIndexChanged += new EventHandler(this.ListViewConditions_SelectedIndexChanged);

      this.olvColName.AspectName = "Name";
      // The returned keys match the "IN" and "OUT" keys of imageList1; PageUpdateUI later reads
      // the same ImageKey to decide whether a row can be deleted.
      this.olvColName.ImageGetter = row =>
      {
        var item = (ConditionRow)row;
        switch (item.RowType)
        {
          case ConditionRow.ECondRowType.inrow: return "IN";
          case ConditionRow.ECondRowType.outrow: return "OUT";
        }
        return "";
      };

      this.olvColExp.AspectName = "Expression";
      this.olvColExp.AspectToStringConverter = value =>
      {
        // Empty expressions display a placeholder text instead of a blank cell.
        if (string.IsNullOrEmpty((string)value))
        {
          return CommonStrings.Missing_Expression_PlaceHolder;
        }
        else
        {
          return (string)value;
        }
      };

      // Red rendering is used for expression text that is blank or starts with "<".
      this.olvColExp.Renderer = new UIUtil.MyRedBaseRender(txt => string.IsNullOrWhiteSpace(txt) || txt.StartsWith("<"));
      // The Expression column uses _ConditionEditor to build its editor and _ExpressionCommit to
      // store OUT row values.
      UIUtil.AddCustomControlEditHandler(this.listViewConditions, this.olvColExp.Index, this._ConditionEditor, this._ExpressionCommit);

      this.listViewConditions.CellEditStarting += (sender, e) =>
      {
        try
        {
          var item = (ConditionRow)e.RowObject;
          // The OUT row's name is not edited here, because SetRuleName keeps it equal to the rule
          // name.
          if ((item != null) && (e.Column.Index == 0) && (item.RowType == ConditionRow.ECondRowType.outrow))
          {
            e.Cancel = true;
            return;
          }

          // For an OUT row in any column after the name, double-clicking the editor opens the
          // expression editor, and an accepted result is prefixed with "F$" once, never twice.
          if ((item != null) && (e.Column.Index > 0) && (item.RowType == ConditionRow.ECondRowType.outrow))
          {
            var defCtl = e.Control;
            defCtl.DoubleClick += (a, c) =>
            {
              bool res = Main.EditExpression(defCtl, null, null, null);
              if (res)
              {
                if (!defCtl.Text.StartsWith("F$"))
                {
                  defCtl.Text = "F$" + defCtl.Text;
                }
              }
            };
            return;
          }
        }
        catch (Exception ex)
        {
          UIUtil.ShowExceptionDialog(this.Main, ex);
          return;
        }
      };

      this.listViewConditions.UseCellFormatEvents = true;
      this.listViewConditions.FormatCell += this.ListViewConditions_FormatCell;
    }

    /// <summary>
    /// Main must be set here before any rule is loaded, since LoadRule, SaveRule and the editors
    /// all go through it.
    /// </summary>
    public void OnInit(MyEdgeBarControl state)
    {
      Main = state;
      Translate();
      if (Main.IsHighDPIMode)
      {
        // High-DPI mode enlarges toolbar icons from 20 to 24 pixels.
        this.toolStripConditions.ImageScalingSize = new Size(24, 24);
      }
      UIUtil.ThemeControlFix(this);
      UIUtil.MakeToolTipOwnerDraw(this.toolStripConditions);
      UIUtil.MakeToolTipOwnerDraw(this.toolTip1);
    }

    public void OnTranslatePage()
    {
      Translate();
    }

    public void OnThemeChange()
    {
    }

    /// <summary>
    /// Both saving and leaving the page commit the name and rename references through SaveRule.
    /// </summary>
    public void OnBeforeSave()
    {
      this.SaveRule();
    }

    public void OnClearPage()
    {
    }

    public void OnLockPage(bool value)
    {
    }

    public void OnEnterPage(string options)
    {
    }

    public void OnLeavePage()
    {
      this.SaveRule();
      this.HideSelectionOnLastTextBoxFound();
    }

    public void OnReloadPage()
    {
    }

    public void OnSearchNext(string text)
    {
    }

    public void OnHelp()
    {
      HelpManager.ShowHelp(this, "Help\\sedc_help.chm", "2015");
    }

    public void OnLicenseChange()
    {
    }

    public void OnNotifyPage(string eventName, object eventArg)
    {
    }

    /// <summary>
    /// Reports what the host may do with this page: activation, saving, translation and help, but
    /// no search or reload.
    /// </summary>
    public void OnPageInfo(ref PageInfo info)
    {
      info.CanActivate = true;
      info.CanSave = true;
      info.CanSearch = false;
      info.CanTranslate = true;
      info.CanReload = false;
      info.CanHelp = true;
      info.PageDesc = "";
    }

    private void ListViewConditions_SelectedIndexChanged(object sender, EventArgs e)
    {
      this.PageUpdateUI();
    }

    /// <summary>
    /// Builds the Expression-column editor: OUT rows get a drop-down list of field data types
    /// preselected with the rule's type, IN rows get a text box whose button opens the expression
    /// editor. Returns null after showing an exception dialog.
    /// </summary>
    private Control _ConditionEditor(BrightIdeasSoftware.CellEditEventArgs arg)
    {
      try
      {
        var cond = (ConditionRow)arg.RowObject;
        if (cond.RowType == ConditionRow.ECondRowType.outrow)
        {
          var combo = new ComboBox();
          combo.DropDownStyle = ComboBoxStyle.DropDownList;
          UIUtil.FillComboWithEnum(combo, typeof(InputField.EFieldDataType), false, true, true);
          UIUtil.SelectComboValue(combo, this.thisRule.DataType);

          return combo;
        }
        else
        {
          var box = new Controls.TextBoxWithButton()
          {
            ButtonEnabled = true,
            ButtonImage = Properties.Resources.formula_16,
            ButtonTooltip = "",
            ButtonVisible = true,
            UseImageTooltip = false
          };

          box.ButtonClick += this.ConditionEditor_ButtonClick;
          return box;
        }
      }
      catch (Exception ex)
      {
        UIUtil.ShowExceptionDialog(this.Main, ex);
        return null;
      }
    }

    private void ConditionEditor_ButtonClick(object sender, EventArgs e)
    {
      _ = this.Main.EditExpression((Control)sender, null, null, null);
    }

    /// <summary>
    /// Only OUT rows are handled: the chosen drop-down text is a translated enum name, mapped back
    /// to EFieldDataType with unknown as the fallback and stored on the rule, not on the row.
    /// </summary>
    private void _ExpressionCommit(BrightIdeasSoftware.CellEditEventArgs arg)
    {
      var cond = (ConditionRow)arg.RowObject;
      if (cond.RowType == ConditionRow.ECondRowType.outrow)
      {
        var newValue = arg.NewValue.ToString();
        EFieldDataType type = LanguageManager.GetEnumFromTranslation(newValue, EFieldDataType.unknown);
        this.thisRule.DataType = type;
      }
    }

    public void OnStartEditRule(RuleItem rule)
    {
      this.thisRule = rule;

      // The backup is taken before loading, so a restore sees the rule as it was when editing
      // started.
      _ruleBackup = thisRule.Clone();
      this.LoadRule();
    }

    public void OnEndEditRule()
    {
      this.SaveRule();
    }

    /// <summary>
    /// CopyFrom writes the backup into the same rule object, so references held elsewhere stay
    /// valid; the previous selection index is reapplied only if the reloaded list still has that
    /// many rows.
    /// </summary>
    public void OnRestoreEditRule()
    {
      try
      {
        var prevIdx = this.listViewConditions.SelectedIndex;
        this.thisRule.CopyFrom(this._ruleBackup);
        this.LoadRule();
        if (prevIdx < this.listViewConditions.Items.Count)
          this.listViewConditions.SelectedIndex = prevIdx;

        this.listViewConditions.Focus();
      }
      catch (Exception ex)
      {
        UIUtil.ShowExceptionDialog(this, ex);
      }
    }

    /// <summary>
    /// Reports no problems for this rule type.
    /// </summary>
    public List<string> CheckRule()
    {
      return new List<string>();
    }

    public void OnSelectText(RuleSearchItemFound found, string textSearch)
    {
      switch (found.eTarget)
      {
        // A hit in the rule name selects text in tbRuleName and clears the grid highlight.
        case RuleSearchItemFound.E_RuleSearchTarget.Name:
          {
            UIUtil.SelectInTextBox(tbRuleName, ref _lastTextBoxFound, textSearch);
            this.listViewConditions.SelectedObject = null;
            _selectedRow = 0;
            _selectedCol = 0;
            break;
          }
        default:
          {
            this.HideSelectionOnLastTextBoxFound();
            // CondID is matched against each condition's GetHashCode. Example: the hit is in the
            // third row with ColIdx 3, so _selectedRow becomes 3 and FormatCell colours row index
            // 2, grid column 2, which is C1. If no condition matches, SelectedIndex is -1 and
            // _selectedRow 0, so nothing is highlighted.
            if (found.CondID != 0)
            {
              this.listViewConditions.SelectedObject = thisRule.Conditions.FirstOrDefault(c=>c.GetHashCode() == found.CondID);
              _selectedRow = this.listViewConditions.SelectedIndex + 1;
              _selectedCol = found.ColIdx;
              // The list selection is dropped again, leaving the yellow cell as the only marker of
              // the hit.
              listViewConditions.SelectedObject = null;
              this.listViewConditions.Refresh();
            }
            break;
          }
      };
    }

    /// <summary>
    /// Every cell is painted on each format pass, so cells that no longer match return to the
    /// list's background colour.
    /// </summary>
    private void ListViewConditions_FormatCell(object sender, BrightIdeasSoftware.FormatCellEventArgs e)
    {
      if((e.ColumnIndex == _selectedCol - 1) && ( e.RowIndex == _selectedRow - 1))
      {
        e.SubItem.BackColor = Color.Yellow;
      }
      else
        e.SubItem.BackColor = this.listViewConditions.BackColor;
    }

    /// <summary>
    /// Only acts if a name-box hit is still shown; resetting _selectedCol to 0 removes any grid
    /// highlight as well.
    /// </summary>
    private void HideSelectionOnLastTextBoxFound()
    {
      if (_lastTextBoxFound != null)
      {
        _lastTextBoxFound.HideSelection = true;
        _lastTextBoxFound = null;

        _selectedRow = 1;
        _selectedCol = 0;
      }
    }

    /// <summary>
    /// Null rule means nothing is being edited. The grid and toolbar stay read-only below the
    /// standard licence level, while the name box stays editable.
    /// </summary>
    private void LoadRule()
    {
      if (this.thisRule == null)
        return;

      this.SetRuleName(this.thisRule.Name);

      this.FillConditions();

      var isEnabled = Main.LicenseGreaterOrEqualTo(AILicenseManager.ELicenseType.standard);
      this.listViewConditions.Enabled = isEnabled;
      this.toolStripConditions.Enabled = isEnabled;
    }

    private void SaveRule()
    {
      if (this.thisRule == null)
        return;

      var originalName = this.thisRule.Name;
      var newName = this.tbRuleName.Text;
      // The rename is compared with the name as last saved, and other rules are rewritten only
      // if they use that name.
      if (SafeUtil.IsStringRenamed(originalName, newName))
      {
        List<string> usedByRules;
        if (this.Main.Data.IsVariableInUse(originalName, out usedByRules))
        {
          DataModelExt.ReplaceVariableCallBackDelegate onReplaced = this.Main.Compiler.VariableRename;
          Main.Data.ReplaceVariable(originalName, newName, onReplaced);
        }
      }

      // The name is saved only after references in other rules have been rewritten from the old
      // name.
      this.thisRule.Name = this.tbRuleName.Text;

      this.SaveConditions();

      // Asks the rules page to refresh so it shows the new name and conditions.
      this.Main.SignalToRulesPage("REFRESH", "");
    }

    /// <summary>
    /// Sets the name box and the first OUT row's name together, keeping the rule's output row named
    /// after the rule.
    /// </summary>
    private void SetRuleName(string ruleName)
    {
      try
      {
        this.lockEvents = true;
        this.tbRuleName.Text = ruleName;
        // update also the first condition
        var firstCondOutRow = this.GetFirstOutCondition();
        if (firstCondOutRow != null)
        {
          firstCondOutRow.Name = ruleName;
          this.listViewConditions.BuildList();
        }
      }
      finally
      {
        this.lockEvents = false;
      }
    }

    private void TsbAddRow_Click(object sender, EventArgs e)
    {
      this.AddConditionRow();
    }

    private void TsbDelRow_Click(object sender, EventArgs e)
    {
      this.DelConditionRow();
    }

    private void TsbAddColumn_Click(object sender, EventArgs e)
    {
      this.AddConditionCol();
    }

    private void TsbDelColumn_Click(object sender, EventArgs e)
    {
      this.DelConditionCol();
    }

    private void TsbEditExcel_Click(object sender, EventArgs e)
    {
      // Runs on a worker task because the Excel edit blocks until the user finishes; results are
      // brought back to the UI thread inside EditWithExcel.
      Task.Run(new Action(this.EditWithExcel));
    }

    /// <summary>
    /// Writes the rule to a temporary sheet, lets the user edit it in Excel, then replaces all
    /// conditions with the rows read back. Holding Ctrl when this starts keeps the temp file and
    /// opens it in Notepad instead of deleting it.
    /// </summary>
    private void EditWithExcel()
    {
      string tempFile = "";
      bool editingDone = false;
      try
      {
        if (this.thisRule.RuleType != RuleItem.ERuleType.truthtable)
          return;

        editingDone = KeyboardUtil.IsCtrlPressed();

        List<string> header;
        var txt = new List<string[]>();

        // Sheet layout: a header row TYPE, NAME, EXPRESSION, C1 to Cn, then all IN rows, then all
        // OUT rows. Example: with Columns = 2 and an IN row holding one value, the row is IN,
        // name, expression, value, "".
        int cols = this.thisRule.Columns;

        header = new List<string> { "TYPE", "NAME", "EXPRESSION" };
        for (int i = 0; i < cols; i++)
        {
          header.Add("C" + (i + 1));
        }
        txt.Add(header.ToArray());

        foreach (var item in this.thisRule.ConditionsByType(ConditionRow.ECondRowType.inrow))
        {
          var itemCols = item.ColumnsCount();
          header = new List<string> { "IN", item.Name, item.Expression };
          for (int i = 0; i < cols; i++)
          {
            if (i < itemCols)
              header.Add(item.Columns[i]);
            else
              header.Add("");
          }
          txt.Add(header.ToArray());
        }

        foreach (var item in this.thisRule.ConditionsByType(ConditionRow.ECondRowType.outrow))
        {
          var itemCols = item.ColumnsCount();
          header = new List<string> { "OUT", item.Name, item.Expression };
          for (int i = 0; i < cols; i++)
          {
            if (i < itemCols)
              header.Add(item.Columns[i]);
            else
              header.Add("");
          }
          txt.Add(header.ToArray());
        }

        // A fragment of a new GUID makes the temp file name unique.
        var extension = GardeFen.VisualBasic.Utility.KeygenUtils.CreateGUID(true).Substring(8);
        tempFile = Path.Combine(Path.GetTempPath(), "$$RD_TruthTable_" + extension + ".csv");

        var opt = ExcelOptions.DefaultCsv().WithCsvSepHeader().WithCsvSeparator("\t");
        // The file is written as .xlsx with the default Excel options.
        tempFile = Path.ChangeExtension(tempFile, ".xlsx");
        opt = ExcelOptions.DefaultXls();
        bool ok = ExcelManager.EditWithExcel(tempFile, txt, opt);
        // If the edit is not confirmed, the rule is left untouched.
        if (!ok)
          return;

        // The rows parsed below are the contents of txt after ExcelManager.EditWithExcel returns.
        int maxlen = txt.Max(dt => dt.Length);
        // Any other first-cell marker stops the import before the rule's rows are touched.
        var knownMarkers = new[] { "TYPE", "IN", "OUT" };
        if (txt.Any(row => !knownMarkers.Contains(row[0].RemoveQuote())))
        {
          UIUtil.ShowWarningDialog(this, LanguageManager.LNG("pnlTruthNodeTable_ExcelImportFail", "Cannot read back TruthTable file, expected TYPE|IN|OUT markers on first column."));
          return;
        }
        foreach (string[] item in txt)
        {
          switch (item[0].RemoveQuote())
          {
            // The TYPE row resets the rule: the number of value columns is its cell count minus 3,
            // so a header with 6 cells gives 3 columns.
            case "TYPE":
              cols = item.Length - 3;
              this.thisRule.Conditions.Clear();
              this.thisRule.Columns = cols;
              break;

            case "IN":
              var condIn = new ConditionRow()
              {
                RowType = ConditionRow.ECondRowType.inrow,
              };
              condIn.Name = item[1].RemoveQuote();
              // IN expressions are unquoted with RemoveQuoteEx, OUT expressions with RemoveQuote.
              condIn.Expression = SafeUtil.RemoveQuoteEx(item[2]);
              condIn.Columns = new List<string>(cols);
              for (int i = 3; i < item.Length && i < maxlen; i++)
              {
                condIn.Columns.Add(item[i].RemoveQuote());
              }
              thisRule.Conditions.Add(condIn);
              break;

            case "OUT":
              var condOut = new ConditionRow()
              {
                RowType = ConditionRow.ECondRowType.outrow,
              };
              condOut.Name = item[1].RemoveQuote();
              condOut.Expression = item[2].RemoveQuote();
              condOut.Columns = new List<string>(cols);
              for (int i = 3; i < item.Length && i < maxlen; i++)
              {
                condOut.Columns.Add(item[i].RemoveQuote());
              }
              thisRule.Conditions.Add(condOut);
              break;

          }
        }

        // FillConditions touches the list view, so it runs on the UI thread; it also overwrites
        // the first OUT row's expression with the rule's data type.
        this.InvokeIfRequired(() =>
        {
          this.FillConditions();
          UIUtil.ShowInfoDialog(this, LanguageManager.LNG("pnlTruthNodeTable_TruthTableUpdated", "Truthtable reimported successfully."));
        });
      }
      catch (Exception ex)
      {
        UIUtil.ShowExceptionDialog(this, ex);
      }
      finally
      {
        // The temp file is deleted unless Ctrl was held; a failed delete is ignored.
        if (!string.IsNullOrEmpty(tempFile) && File.Exists(tempFile))
        {
          if (editingDone)
          {
            SystemUtil.OpenWithNotepad(tempFile);
          }
          else
          {
            try
            {
              File.Delete(tempFile);
            }
            catch (Exception)
            {
            }
          }
        }
      }
    }

    #region ConditionRows helpers
    /// <summary>
    /// Returns null if the rule has no condition list or no OUT row.
    /// </summary>
    private ConditionRow GetFirstOutCondition()
    {
      if (thisRule.Conditions == null)
        return null;
      return thisRule.Conditions.FirstOrDefault(cond => cond.RowType == ConditionRow.ECondRowType.outrow);
    }

    /// <summary>
    /// Normalises the rule and rebuilds the grid: ensures a condition list, a string type when
    /// unknown, at least one IN row named R1, one OUT row named after the rule, and at least one
    /// value column.
    /// </summary>
    private void FillConditions()
    {
      if (this.thisRule.Conditions == null)
        this.thisRule.Conditions = new List<ConditionRow>();
      if (this.thisRule.DataType == EFieldDataType.unknown)
        this.thisRule.DataType = InputField.EFieldDataType.@string;
      // at least one row IN and one row OUT
      if (!this.thisRule.Conditions.Exists(cond => cond.RowType == ConditionRow.ECondRowType.inrow))
      {
        this.thisRule.Conditions.Add(new ConditionRow() { RowType = ConditionRow.ECondRowType.inrow, Name = "R1", Columns = new List<string>() });
      }
      if (!this.thisRule.Conditions.Exists(cond => cond.RowType == ConditionRow.ECondRowType.outrow))
      {
        this.thisRule.Conditions.Add(new ConditionRow() { RowType = ConditionRow.ECondRowType.outrow, Name = this.thisRule.Name, Columns = new List<string>() });
      }
      var firstCondOutRow = this.GetFirstOutCondition();
      if (firstCondOutRow != null)
      {
        // The first OUT row's expression always shows the translated data type, whatever text it
        // held before.
        firstCondOutRow.Expression = thisRule.DataType.TranslateEnum();
      }
      // at least one col
      if (this.thisRule.Columns <= 1)
        this.thisRule.Columns = 1;

      // internal update col
      this.listViewConditions.Items.Clear();
      // Removes all value columns, keeping only Name and Expression, so AddConditionCol renumbers
      // from C1.
      while (this.listViewConditions.AllColumns.Count > 2)
      {
        this.listViewConditions.AllColumns.RemoveAt(this.listViewConditions.AllColumns.Count - 1);
      }
      this.listViewConditions.BeginUpdate();
      // Each AddConditionCol call numbers its column from CurrColCount, so this loop recreates C1
      // to Cn; thisRule.Columns is not raised because no number exceeds it.
      for (int i = 0; i < this.thisRule.Columns; i++)
        AddConditionCol();
      this.listViewConditions.EndUpdate();
      this.listViewConditions.SetObjects(this.thisRule.Conditions);
      this.listViewConditions.BuildList();

      this.listViewConditions.AutoResizeColumns(ColumnHeaderAutoResizeStyle.ColumnContent);

      this.listViewConditions.Refresh();

      foreach (BrightIdeasSoftware.OLVColumn col in listViewConditions.Columns)
      {
        // After autosizing to content, value columns (index above 1) are capped at 125 pixels.
        if (col.Index > 1)
        {
          if (col.Width > 125 ) col.Width = 125;
        }
      }

      this.listViewConditions.Refresh();
    }

    private void SaveConditions()
    {
    }

    /// <summary>
    /// Inserts a new IN row right after the last IN row, so IN rows stay ahead of OUT rows.
    /// Example: IN rows at 0 and 1, OUT at 2, so the loop ends with index 1 and "R3" is inserted at
    /// 2; with no IN rows, "R1" goes to index 0. The name is not checked for duplicates.
    /// </summary>
    private void AddConditionRow()
    {
      // find last IN row
      int firstIn = -1;
      for (int i = 0; i < thisRule.Conditions.Count; i++)
      {
        var item = thisRule.Conditions[i];
        if (item.RowType == ConditionRow.ECondRowType.inrow)
          firstIn = i;
      }

      var addedRow = new ConditionRow()
      {
        Name = "R" + (firstIn + 2),
        Expression = "",
        RowType = ConditionRow.ECondRowType.inrow,
        Columns = new List<string>()
      };
      this.thisRule.Conditions.Insert(firstIn + 1, addedRow);
      this.listViewConditions.BuildList();
      if (this.listViewConditions.Items.Count > 0)
        this.listViewConditions.AutoResizeColumns(ColumnHeaderAutoResizeStyle.HeaderSize);
      this.PageUpdateUI();
    }

    private void DelConditionRow()
    {
      if (this.listViewConditions.SelectedIndex < 0)
        return;

      // The toolbar only enables deletion for IN rows, but the row is removed from
      // thisRule.Conditions whatever its type.
      var cond = (ConditionRow)this.listViewConditions.SelectedObject;
      if (cond == null)
        return;
      this.thisRule.Conditions.Remove(cond);
      this.listViewConditions.BuildList();
      this.PageUpdateUI();
    }

    /// <summary>
    /// newColNum is captured by both closures, tying the column to one fixed index in each row's
    /// Columns list.
    /// </summary>
    private void AddConditionCol()
    {
      int newColNum = this.CurrColCount() + 1;
      var newColName = "C" + newColNum;
      var column = new BrightIdeasSoftware.OLVColumn
      {
        Text = newColName,
        Width = 32,
        MaximumWidth = -1,
        MinimumWidth = 32,
        TextAlign = HorizontalAlignment.Center,
        CellEditUseWholeCell = true,
        IsEditable = true,
        FillsFreeSpace = false
      };
      column.AspectGetter = row =>
      {
        var item = (ConditionRow)row;
        if (item == null)
          return "";

        // Rows whose Columns list is shorter than this column show an empty cell.
        if (item.Columns.Count < newColNum)
          return "";

        return item.Columns[newColNum - 1];
      };
      column.AspectPutter = (row, newValue)=>
      {
        var item = (ConditionRow)row;
        if (item == null)
          return;

        // Writing to column newColNum pads the row with empty strings first. Example: newColNum 3
        // and a row with one value adds two "" and then sets index 2.
        while (item.Columns.Count < newColNum)
          item.Columns.Add("");

        item.Columns[newColNum - 1] = (string)newValue;
      };

      this.listViewConditions.AllColumns.Add(column);
      this.listViewConditions.RebuildColumns();

      if (newColNum > this.thisRule.Columns)
        this.thisRule.Columns = newColNum;

      this.PageUpdateUI();
    }

    /// <summary>
    /// Removes only the last value column and keeps at least one; AllColumns holds Name, Expression
    /// and curr value columns, so the last is at index curr + 1. Values already stored in the rows'
    /// Columns lists are left as they are.
    /// </summary>
    private void DelConditionCol()
    {
      int curr = this.CurrColCount();
      if (curr <= 1)
        return;

      this.listViewConditions.AllColumns.RemoveAt(curr + 1);
      this.listViewConditions.RebuildColumns();

      this.thisRule.Columns--;

      this.PageUpdateUI();
    }

    /// <summary>
    /// Value columns only: total columns minus Name and Expression.
    /// </summary>
    private int CurrColCount()
    {
      return this.listViewConditions.AllColumns.Count - 2;
    }
    #endregion

    /// <summary>
    /// Row deletion needs a selected IN row; column deletion needs more than one value column, that
    /// is, more than three visible columns.
    /// </summary>
    private void PageUpdateUI()
    {
      this.tsbDelRow.Enabled = this.listViewConditions.SelectedItem != null && ((ListViewItem)this.listViewConditions.SelectedItem).ImageKey == "IN";
      this.tsbDelColumn.Enabled = this.listViewConditions.Columns.Count > 3;
    }

    private void ButtonHelp_Click(object sender, EventArgs e)
    {
      this.OnHelp();
    }
  }
}
