// The rule and value panels' private fields that none of their pieces declares (the edge-bar
// control, the rule being edited and its backup, the event lock, the last search hit and the
// condition table's designer controls), as their code uses them.
namespace GardeFen.DesignConfigAddin.Panels
{
    using System.Windows.Forms;

    public partial class pnlExpressionRule
    {
        private MyEdgeBarControl Main;
        private RuleItem thisRule;
        private RuleItem _ruleBackup;
        private bool lockEvents;
        private TextBox _lastTextBoxFound;
    }

    public partial class pnlPropertyRule
    {
        private MyEdgeBarControl Main;
        private RuleItem thisRule;
        private RuleItem _ruleBackup;
        private bool lockEvents;
        private TextBox _lastTextBoxFound;
    }

    public partial class pnlConditionTable
    {
        private MyEdgeBarControl Main;
        private RuleItem thisRule;
        private RuleItem _ruleBackup;
        private bool lockEvents;
        private TextBox _lastTextBoxFound;

        private System.ComponentModel.IContainer components = null;
        private TextBox tbRuleName;
        private Label lblCondRule;
        private BrightIdeasSoftware.ObjectListView listViewConditions;
        private BrightIdeasSoftware.OLVColumn olvCondExp;
        private BrightIdeasSoftware.OLVColumn olvCondOper;
        private ToolStrip toolStripConditions;
        private ToolStripButton tsbAddRow;
        private Label btnHelp;
        private ToolTip toolTip1;
    }

    public partial class pnlTruthNodeTable
    {
        private MyEdgeBarControl Main;
        private RuleItem thisRule;
        private RuleItem _ruleBackup;
        private bool lockEvents;
        private TextBox _lastTextBoxFound;
    }

    public partial class pnlRenameRule
    {
        private MyEdgeBarControl Main;
        private bool lockEvents;
        private TextBox _lastTextBoxFound;
    }

    public partial class pnlExpressionValues
    {
        private MyEdgeBarControl Main;
    }
}


namespace GardeFen.DesignConfigAddin.Panels.Values
{
    public partial class pnlExternalValues
    {
        private MyEdgeBarControl Main;
    }
}
