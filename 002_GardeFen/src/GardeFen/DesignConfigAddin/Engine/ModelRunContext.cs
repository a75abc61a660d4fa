/*
 * Holds the mutable state of one run over a model's action list: the model, its actions, the index
 * of the current action, pending skip, jump, exit and stop flags, and a stack of loop frames. A
 * separate debugger event argument pairs a model with an action and that action's link id.
 */
namespace GardeFen.DesignConfigAddin.Engine
{
    using GardeFen.Configurator.RDFoundationModel;
    using System;
    using System.Collections.Generic;
    using System.Windows.Forms;

    public class ModelRunContext
    {
        public ModelInfo CurrentModel;
        public List<ModelAction> ModelActions;
        public int CurrentActionIndex;
        public int GroupSkipScopeLevel;
        public bool GroupSkipPending;
        public int LoopSkipScopeLevel;
        public bool LoopSkipPending;
        public bool LoopNextJumpPending;
        public Stack<LoopContext> LoopStack;
        public bool ExitModelPending;
        public bool ExitProcessPending;
        public bool ExitRestartPending;
        public bool StopRequestPending;
        public string LastPlacedModelKey;
        public ModelRunContext()
        {
            // Created empty here, so the stack is never null after construction unless the public
            // field is replaced.
            LoopStack = new Stack<LoopContext>();
        }
        public ModelAction CurrentAction
        {
            get
            {
                // Returns null when there is no list, the index is negative or the list is empty;
                // otherwise it reads the action at CurrentActionIndex.
                if (ModelActions == null) return null;
                if (CurrentActionIndex < 0) return null;
                if (ModelActions.Count == 0) return null;
                return ModelActions[CurrentActionIndex];
            }
        }
    }

    public class LoopContext
    {
        public string ItemLoopVarName;
        public FMValue LoopValueList;
        public int LoopActionStartIdx;
        public int LoopIndex;

        /// <summary>
        /// Gives 0 when either LoopValueList or its List is null, so a missing value list counts as
        /// zero iterations.
        /// </summary>
        public int LoopCount => LoopValueList?.List != null ? LoopValueList.List.Count : 0;
    }

    // ── Debugger event args ───────────────────────────────────────────────

    public class DebuggerStepEventArgs : EventArgs
    {
        public ModelInfo    Model        { get; }
        public ModelAction  Action       { get; }
        // Pre-computed once at construction.
        public string       ActionLinkId { get; }

        public DebuggerStepEventArgs(ModelInfo model, ModelAction action)
        {
            Model        = model;
            Action       = action;
            ActionLinkId = DataModelExt.LinkID(action, model);
        }
    }
}
