using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Controls;

namespace GardeFen.DesignConfigAddin.Actions
{
    /// <summary>
    /// Base of the rule actions: the edge-bar control the action works for, its place in the
    /// default order, the
    /// named parameters kept on a ModelAction, the texts shown for an action, and the default
    /// editing of an action's expression (a text box whose button opens the expression editor).
    /// </summary>
    public abstract class BaseAction
    {
        /// <summary>Parameter that holds an action's mode (e.g. how a part is placed).</summary>
        public const string Param_Mode = "Mode";

        protected BaseAction(MyEdgeBarControl main)
        {
            Main = main;
        }

        public MyEdgeBarControl Main { get; }

        /// <summary>Position in the default order of the actions (ActionManager gives 10, 20, …).</summary>
        public int Order { get; set; }

        /// <summary>A named parameter of the action; empty when it has none.</summary>
        public string GetParamValue(ModelAction action, string name)
        {
            if (action?.Parameters == null || string.IsNullOrEmpty(name)) return string.Empty;
            return action.Parameters.TryGetValue(name, out var value) && value != null ? value : string.Empty;
        }

        public void SetParamValue(ModelAction action, string name, string value)
        {
            if (action == null || string.IsNullOrEmpty(name)) return;
            if (action.Parameters == null) action.Parameters = new Dictionary<string, string>();
            action.Parameters[name] = value ?? string.Empty;
        }

        /// <summary>The action's mode, or <paramref name="defaultMode"/> when none (or an unknown one) is stored.</summary>
        public T GetMode<T>(ModelAction action, T defaultMode) where T : struct
        {
            var text = GetParamValue(action, Param_Mode);
            return Enum.TryParse(text, out T mode) && Enum.IsDefined(typeof(T), mode) ? mode : defaultMode;
        }

        public void SetMode<T>(ModelAction action, T mode) where T : struct
        {
            SetParamValue(action, Param_Mode, mode.ToString());
        }

        /// <summary>
        /// The one-line description of an action: <paramref name="format"/> with {0} the entity and
        /// {1} the expression, each taken from its override when one is given.
        /// </summary>
        protected string MakeShortDescription(string format, ModelAction action, string refEntityOverride, string exprOverride)
        {
            var ruleAction = this as IRuleAction;
            string entity = !string.IsNullOrEmpty(refEntityOverride) ? refEntityOverride : (ruleAction != null ? ruleAction.RefEntityAspectGetter(action) : action.RefEntityUI());
            string expression = !string.IsNullOrEmpty(exprOverride) ? exprOverride : (ruleAction != null ? ruleAction.ExpressionAspectGetter(action) : action.Expression);
            return string.Format(format, entity ?? string.Empty, expression ?? string.Empty);
        }

        /// <summary>The debug tooltip of an action: its expression, then one "name = value" line per parameter.</summary>
        protected string MakeParamsTooltip(ModelAction action, Dictionary<string, string> parameters)
        {
            var lines = new List<string> { action.Expression ?? string.Empty };
            if (parameters != null)
                lines.AddRange(parameters.Select(p => p.Key + " = " + p.Value));
            return string.Join(Environment.NewLine, lines);
        }

        public string ExpressionAspectGetter(ModelAction action)
        {
            return action.Expression;
        }

        public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
        {
            return new TextBoxWithButton
            {
                Text = exprText ?? action.Expression,
                ButtonImage = Properties.Resources.formula_16,
            };
        }

        /// <summary>Opens the expression editor on the cell's text; true when the expression was changed.</summary>
        public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
        {
            return Main.EditExpression(control, model, null, null);
        }

        public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
        {
            exprNewText = control?.Text ?? exprNewText;
            return true;
        }
    }
}
