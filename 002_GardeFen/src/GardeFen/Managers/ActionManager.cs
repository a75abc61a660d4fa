/*
 * Builds and holds the add-in's table of rule actions, one instance per action type, and gives
 * each a default running order. It also drives the model-selection dialog for a control. That
 * dialog gathers alternates or family-of-assembly members for an occurrence, offers a callback
 * that adds small files as resources, and writes the chosen name back to the control as a relative
 * path where possible. InitializeAllActions must run before Get or OrderedRuleActions return
 * anything. After Dispose the table is null.
 */
using GardeFen.DesignConfigAddin;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using static GardeFen.DesignConfigAddin.ModelAction;
using GardeFen.DesignConfigAddin.Forms;
using SolidEdge.Assembly.Interop;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Actions = GardeFen.DesignConfigAddin.Actions;

namespace GardeFen.Managers
{
    public class ActionManager : IDisposable
    {
        /// <summary>
        /// Keyed by action type, with at most one action per type. Initial capacity 32 covers the
        /// 23 actions registered below.
        /// </summary>
        public Dictionary<EActionType, IRuleAction> RuleActions = new Dictionary<EActionType, IRuleAction>(32);

        // Gibt Liste der Aktion als IRuleAction in der richtigen Abfolge zurück
        public List<IRuleAction> OrderedRuleActions
        {
            get
            {
                // Sorts by BaseAction.Order, so every registered action must derive from
                // BaseAction or the cast throws.
                return RuleActions.Values.ToList().OrderBy(action => ((Actions.BaseAction)action).Order).ToList();
            }
        }

        /// <summary>
        /// Returns null for a type that has not been registered, including before
        /// InitializeAllActions runs.
        /// </summary>
        public IRuleAction Get(EActionType actionType)
        {
            if (RuleActions.ContainsKey(actionType)) return RuleActions[actionType];
            else return null;
        }

        public void InitializeAllActions(MyEdgeBarControl Main)
        {
            // Clearing first lets this run again without Add throwing on duplicate keys. It also
            // replaces every action with a new instance bound to Main.
            RuleActions.Clear();
            RuleActions.Add(EActionType.placepart, new Actions.PlacePartAction(Main));
            RuleActions.Add(EActionType.cadcommand, new Actions.CadCommandAction(Main));
            RuleActions.Add(EActionType.draftupdate, new Actions.DraftUpdateAction(Main));
            RuleActions.Add(EActionType.quicksheet, new Actions.QuickSheetAction(Main));
            RuleActions.Add(EActionType.facestyleset, new Actions.FaceStyleSetAction(Main));
            RuleActions.Add(EActionType.featuresuppress, new Actions.FeatureSuppressAction(Main));
            RuleActions.Add(EActionType.materialset, new Actions.MaterialSetAction(Main));
            RuleActions.Add(EActionType.modelremove, new Actions.ModelRemoveAction(Main));
            RuleActions.Add(EActionType.modelreplace, new Actions.ModelReplaceAction(Main));
            RuleActions.Add(EActionType.modelrename, new Actions.ModelRenameAction(Main));
            RuleActions.Add(EActionType.modelconfig, new Actions.ModelConfigAction(Main));
            RuleActions.Add(EActionType.modelsaveas, new Actions.ModelSaveAsAction(Main));
            RuleActions.Add(EActionType.propertyset, new Actions.PropertySetAction(Main));
            RuleActions.Add(EActionType.variableset, new Actions.VariableSetAction(Main));
            RuleActions.Add(EActionType.coderemarks, new Actions.CodeRemarksAction(Main));
            RuleActions.Add(EActionType.codecommand, new Actions.CodeCommandAction(Main));
            RuleActions.Add(EActionType.codeeval, new Actions.CodeEvalAction(Main));
            RuleActions.Add(EActionType.callsubconfig, new Actions.CallSubConfigAction(Main));
            RuleActions.Add(EActionType.codegroup, new Actions.CodeGroupAction(Main));
            RuleActions.Add(EActionType.codegroupend, new Actions.CodeGroupEndAction(Main));
            RuleActions.Add(EActionType.codeloop, new Actions.CodeLoopAction(Main));
            RuleActions.Add(EActionType.codeloopnext, new Actions.CodeLoopNextAction(Main));
            RuleActions.Add(EActionType.viewconfig, new Actions.ViewConfigAction(Main));

            // Set up the default order
            List<EActionType> AllActions = RuleActions.Keys.Cast<EActionType>().ToList();
            // Orders are assigned in steps of 10 in the dictionary's key enumeration order: 10,
            // 20, 30, up to 230 for 23 actions. The gaps leave room to place an action between two
            // others.
            Int32 actionIndex = 1;
            foreach (EActionType anActionType in AllActions)
            {
                ((Actions.BaseAction)RuleActions[anActionType]).Order = actionIndex * 10;
                actionIndex++;
            }

        }

        /// <summary>
        /// Returns true only when the dialog is confirmed with a selection. Exceptions are shown in
        /// a dialog instead of thrown, and the value of changed at that moment is returned.
        /// </summary>
        public bool SelectModel(Control sender, MyEdgeBarControl Main, ModelInfo model, bool altAllowed, bool embAllowed, bool brwAllowed, bool expAllowed)
        {
            bool changed = false;
            try
            {
                if (model == null) return false;

                // The model is looked up from its Base64 reference key. If it cannot be resolved,
                // there is nothing to offer and false is returned.
                object omodel = SolidEdgeUtil.GetMainDocOrOccurrenceFromBase64Key(Main.KeyContext, model.Refkey, model.Name);
                if (omodel == null) { return false; }

                // wenn ein Occurrence (Referenzmodell) oder ein Fremddokument übergeben wird
                // dann versuchen Alternativen aufzulösen
                Occurrence occurrence = null;
                if (omodel is Occurrence) occurrence = (Occurrence)omodel;
                // Flag: Liste von FOA Items
                Boolean FOAList = false;

                List<String> Alternates = new List<string>();
                if (occurrence != null)
                {
                    Alternates = SolidEdgeUtil.GetAlternates(occurrence, false);
                    // Family-of-assembly members are used only when the occurrence has no
                    // alternates. FOAList records that, so that a chosen "#" name can be rewritten
                    // later.
                    if (Alternates.Count == 0 && occurrence.IsFamilyOfAssembly)
                    {
                        Alternates = SolidEdgeUtil.GetFOAMembers(occurrence);
                        if (Alternates.Count > 0) FOAList = true;
                    }
                }

                List<String> ASMResources = Main.Data.Resources.Where(x => x.IsSolidEdgeResource()).Select(y => y.Name).ToList();
                // Callback for the dialog. It adds each existing file of at most 524288 bytes (512
                // KiB) as a resource and returns the files it added. Files that are larger,
                // missing or fail are skipped silently, and null input gives an empty list.
                var SyncResources = new Func<IEnumerable<String>, List<String>>((resToAdd) =>
                {
                    List<String> sync = new List<String>();
                    if (resToAdd == null) return sync; 

                    foreach (String AFile in resToAdd)
                    {
                        try
                        {
                            System.IO.FileInfo fi = new FileInfo(AFile);
                            if (fi.Exists && fi.Length <= 524288L)
                            {
                                Main.Data.AddResourceFile(AFile, true);
                                sync.Add(AFile);
                            }
                        }
                        catch (Exception) { }
                    }
                    return sync;
                });

                String refself = RuleUtil.CleanReferenceName(sender.Text);
                // Names starting with "!", "#" or "{" are not file paths, so only plain names are
                // resolved against the assembly path. If resolution fails, the cleaned name is
                // kept.
                if (!String.IsNullOrWhiteSpace(refself) && !refself.StartsWith("!") && !refself.StartsWith("#") && !refself.StartsWith("{"))
                {
                    String absolute;
                    if (PathUtil.FileResolve(Main.AsmPath, null, refself, out absolute))
                    {
                        refself = absolute;
                    }

                }

                // Dialog anzeigen
                String selectedName = null;
                var dres = FormModelSelector.ShowModelSelector(Main, sender, Main.Settings.UserSettings,
                    SyncResources, model.File, altAllowed, embAllowed, brwAllowed, expAllowed, Alternates, ASMResources, refself, Main.AsmPath, ref selectedName);

                // Etwas gewählt?
                if (dres == DialogResult.OK && selectedName != null)
                {
                    changed = true;

                    // ggfs. relativen Pfad holen
                    if (selectedName != null && selectedName != "BY_EXP" && !selectedName.StartsWith("{") && !selectedName.StartsWith("#") && !selectedName.StartsWith("!"))
                    {
                        String assemblyDirectory = PathUtil.QualifyPath(Path.GetDirectoryName(Main.AsmDoc.FullName));
                        String rel = PathUtil.GetRelativePath(assemblyDirectory, selectedName);

                        if (rel != null) selectedName = rel;
                    }
                    // Alternative als !
                    if (FOAList && selectedName.StartsWith("#"))  selectedName = "!" + selectedName.Substring(1); 
                    sender.Text = selectedName;
                }
            }
            catch (Exception e) { UIUtil.ShowExceptionDialog(Main, e); }

            return changed;

        }

        #region IDisposable Support
        private bool disposedValue = false;

        protected virtual void Dispose(bool disposing)
        {
            // disposedValue makes repeated Dispose calls do nothing.
            if (!disposedValue)
            {
                if (disposing)
                {
                    if (RuleActions != null) RuleActions.Clear();
                    // After this, Get and OrderedRuleActions would dereference null, so the
                    // manager must not be used once disposed.
                    RuleActions = null;
                }

                disposedValue = true;
            }
        }
        
        public void Dispose()
        {
            // Ändern Sie diesen Code nicht. Fügen Sie Bereinigungscode oben in Dispose(bool disposing) ein.
            Dispose(true);
            GC.SuppressFinalize(this);
        }
        #endregion


    }
}
