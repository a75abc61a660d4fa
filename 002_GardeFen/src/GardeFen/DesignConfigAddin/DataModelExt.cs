/*
 * Extension methods and static helpers that query and edit a DataModel's models, draft models,
 * inputs, rules and embedded file resources, along with the objects held inside it. Regular models
 * sit in the Models dictionary keyed by Refkey, while drawing models sit in the DraftModels list
 * and are addressed through "DFT|file" keys that ExtendedRefKey builds and ModelExist and
 * GetModelByKey take apart again. Selection, Position ordering, ID assignment and variable
 * renaming walk both collections together, and a rename fans out from the DataModel to selected
 * models, rules and inputs, each returning how many properties it rewrote. Resources are held as
 * Base64 content and are referred to elsewhere by "{F:name}" monikers that FileMoniker builds and
 * FindResourceFile strips.
 */
using Newtonsoft.Json;
using Newtonsoft.Json.Serialization;
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;
using System.IO;
using System.Drawing.Imaging;

namespace GardeFen.DesignConfigAddin
{
	public static class DataModelExt   //Extension methods for DataModel
	{
		/// <summary>
		/// Reserved Refkey values; MainAsmKey and MainOccKey are compared against model.Refkey by
		/// the ModelInfo checks further down.
		/// </summary>
		public const string MainAsmKey = "$MAINASMKEY$";
		public const string MainOccKey = "$MAINOCCKEY$";
		public const string FileMissingKey = "$MISSINGFILEKEY$";
		public const string DraftFileKey = "$DRAFTFILEKEY$";

		/// <summary>
		/// Returns true when the model is null or all four parts are missing or empty. Models count
		/// only through their selected entries, so a model whose models are all unselected and
		/// which has no inputs, rules or resources is reported empty.
		/// </summary>
		public static bool IsEmpty(this DataModel dataModel)
		{
			if (dataModel == null) return true;
			bool bNoModels = dataModel.Models == null || dataModel.SelectedModels().Count == 0;
			bool bNoInputs = dataModel.Inputs == null || dataModel.Inputs.Count == 0;
			bool bNoRules = dataModel.Rules == null || dataModel.Rules.Count == 0;
			bool bNoResources = dataModel.Resources == null || dataModel.Resources.Count == 0;
			bool bHasData = bNoModels && bNoInputs && bNoRules && bNoResources;
			return bHasData;
		}

		/// <summary>
		/// A key starting with "DFT|" is looked up among the draft models by file name (for example
		/// "DFT|frame.dft" searches for "frame.dft"); any other key must be an exact Models
		/// dictionary key.
		/// </summary>
		public static bool ModelExist(this DataModel dataModel, string modelKey)
		{
			if (string.IsNullOrEmpty(modelKey)) return false;
			if (modelKey.StartsWith("DFT|")) //Draft file
			{
				return dataModel.DraftModelExist(modelKey.Substring(4));
			}
			return dataModel.Models.ContainsKey(modelKey);
		}

		public static bool DraftModelExist(this DataModel dataModel, string dftFile)
		{
			if (string.IsNullOrEmpty(dftFile)) return false;
			// Draft models are matched by their file name without folder, so the same name in two
			// folders counts as the same draft.
			return dataModel.DraftModels.Any(dmd => PathUtil.IsSameFileName(dmd.ShortFileName(), dftFile));
		}

		/// <summary>
		/// Uses the same key scheme as ModelExist and returns null rather than throwing for an
		/// empty or unknown key.
		/// </summary>
		public static ModelInfo GetModelByKey(this DataModel dataModel, string modelKey)
		{
			if (String.IsNullOrEmpty(modelKey)) return null;
			if (modelKey.StartsWith("DFT|")) //Draft file
			{
				return dataModel.GetDraftModelByFile(modelKey.Substring(4));
			}
			if (!dataModel.Models.ContainsKey(modelKey)) return null;
			return dataModel.Models[modelKey];
		}

		/// <summary>
		/// Searches Models first and DraftModels second, so if both hold the same ID the regular
		/// model wins.
		/// </summary>
		public static ModelInfo GetModelByID(this DataModel dataModel, string modelID)
		{
			if (String.IsNullOrEmpty(modelID)) return null;
			ModelInfo model = dataModel.Models.Values.FirstOrDefault(m => m.ID == modelID);
			if (model != null) return model;
			model = dataModel.DraftModels.FirstOrDefault(m => m.ID == modelID);
			if (model != null) return model;
			return null;
		}

		public static bool IsModelSelected(this DataModel dataModel, string modelKey)
		{
			var model = dataModel.GetModelByKey(modelKey);
			if (model == null) return false;
			return model.Selected;
		}

		/// <summary>
		/// Deselecting a model also removes it from the data model unless it still has actions or
		/// rules pointing at it; ExtendedRefKey is used so that drawings go through the "DFT|"
		/// lookup. With includeDuplicated the Selected flag is then copied onto every duplicate
		/// that shares the model's Refkey and is still present.
		/// </summary>
		public static void SetModelSelected(this DataModel dataModel, string modelKey, bool value, bool includeDuplicated)
		{
			var model = dataModel.GetModelByKey(modelKey);
			if (model != null)
			{
				model.Selected = value;
				if (!value)
				{
					if (!dataModel.IsModelWithRules(model.ExtendedRefKey()))
					{
						dataModel.RemoveModel(model, includeDuplicated);
					}
				}

				if (includeDuplicated)
				{
					var duplicateds = dataModel.DuplicatedModels(model.Refkey);
					duplicateds.ForEach(m =>
					{
						m.Selected = value;
					});
				}
			}
		}

		/// <summary>
		/// Drawings are removed from DraftModels by reference and return false if absent. Other
		/// models are found by value equality first, falling back to the Refkey key; the return
		/// value reflects only that main removal, not the duplicates.
		/// </summary>
		public static bool RemoveModel(this DataModel dataModel, ModelInfo model, bool includeDuplicated)
		{
			if (model == null) return false;
			if (model.IsDrawingModel())
			{
				if (dataModel.DraftModels.Contains(model))
				{
					dataModel.DraftModels.Remove(model);
					return true;
				}
			}
			else
			{
				bool bRet = false;
				// FirstOrDefault on a dictionary yields a default pair with a null Key when
				// nothing matches, which is why the key is tested for null before use.
				var key = dataModel.Models.FirstOrDefault(pair => pair.Value.Equals(model)).Key;
				if (key != null && dataModel.Models.ContainsKey(key))
				{
					dataModel.Models.Remove(key);
					bRet = true;
				}
				else
				{
					if (dataModel.Models.ContainsKey(model.Refkey))
					{
						dataModel.Models.Remove(model.Refkey);
						bRet = true;
					}
				}

				if (includeDuplicated)
				{
					var duplicateds = dataModel.DuplicatedModels(model.Refkey);
					duplicateds.ForEach(m =>
					{
						var entry = dataModel.Models.FirstOrDefault(kv => kv.Value.Equals(m));
						// The same default pair gives an empty-or-null Key for a duplicate no
						// longer in Models, so such duplicates are skipped.
						if (!string.IsNullOrEmpty(entry.Key)) dataModel.Models.Remove(entry.Key);
					});
				}
				return bRet;
			}
			return false;
		}

		/// <summary>
		/// A model without a Position is appended after the selected models: with three selected
		/// models it receives Position 4. An existing entry with the same Refkey is replaced by the
		/// new object.
		/// </summary>
		public static void AddOrUpdateModel(this DataModel dataModel, ModelInfo model)
		{
			if (model == null) return;
			if(model.Position <= 0)
			{
				model.Position = dataModel.ModelsOrdered().Count() + 1;
			}
			if (string.IsNullOrEmpty(model.Refkey)) throw new ArgumentException("ModelKey is mandatory.");
			if (!dataModel.Models.ContainsKey(model.Refkey))
			{
				dataModel.Models.Add(model.Refkey, model);
			}
			else
			{
				dataModel.Models[model.Refkey] = model;
			}
		}

		/// <summary>
		/// Only drawings are accepted; the match against existing drafts is by short file name.
		/// Refkey and Selected are always copied onto the existing draft, and unless
		/// DoNotReplaceExistingObject is set the new object then takes its slot at the same index,
		/// so list order is kept.
		/// </summary>
		public static void AddOrUpdateDraftModel(this DataModel dataModel, ModelInfo model, bool DoNotReplaceExistingObject)
		{
			if (model == null) return;
			if (!model.IsDrawingModel()) return;
			if (model.Position <= 0)
			{
				model.Position = dataModel.ModelsOrdered().Count() + 1;
			}
			var existModel = dataModel.GetDraftModelByFile(model.ShortFileName());
			if (existModel == null)
			{
				dataModel.DraftModels.Add(model);
			}
			else
			{
				existModel.Refkey = model.Refkey;
				existModel.Selected = model.Selected;
				if (DoNotReplaceExistingObject) return;
				
				// Removing and inserting at the same index keeps the draft's place in DraftModels
				// instead of moving it to the end.
				var pos = dataModel.DraftModels.IndexOf(existModel);
				dataModel.DraftModels.RemoveAt(pos);
				dataModel.DraftModels.Insert(pos, model);
			}
		}

		/// <summary>
		/// A model counts as having rules when it owns at least one action or when any rule's
		/// ModelRef equals the given key exactly; throws on an empty key and returns false for an
		/// unknown one.
		/// </summary>
		public static bool IsModelWithRules(this DataModel dataModel, string modelKey)
		{
			if (string.IsNullOrEmpty(modelKey)) throw new ArgumentException("ModelKey is mandatory.");
			if (!dataModel.ModelExist(modelKey)) return false;
			var model = dataModel.GetModelByKey(modelKey);
			if (model.ModelActions != null && model.ModelActions.Count > 0) return true;
			if (dataModel.Rules.Any(rule => rule.ModelRef == modelKey)) return true;
			return false;
		}

		/// <summary>
		/// Same test as the key-based overload, but compares rules against model.Refkey directly
		/// and does not check that the model belongs to this data model.
		/// </summary>
		public static bool IsModelWithRules(this DataModel dataModel, ModelInfo model)
		{
			if (model.ModelActions != null && model.ModelActions.Count > 0) return true;
			if (dataModel.Rules.Any(rule => rule.ModelRef == model.Refkey)) return true;
			return false;
		}

		/// <summary>
		/// Unlike IsModelWithRules, an unknown key is an error here rather than a false result.
		/// </summary>
		public static bool IsModelInternalComponent(this DataModel dataModel, string modelKey)
		{
			if (string.IsNullOrEmpty(modelKey)) throw new ArgumentException("ModelKey is mandatory.");
			if (!dataModel.ModelExist(modelKey)) throw new ArgumentException("ModelKey is unknown.");
			var model = dataModel.GetModelByKey(modelKey);
			return model.IsInternalComponent();
		}

		/// <summary>
		/// IgnoreAssembly filters out only the plain assembly type; assembly_alt, assembly_fam and
		/// assembly_int entries stay in the list. Draft models are never included.
		/// </summary>
		public static List<ModelInfo> SolidModels(this DataModel dataModel, bool IgnoreAssembly)
		{
			if (IgnoreAssembly)
				return dataModel.Models.Values.Where(m => m.Type != ModelInfo.EModelType.assembly).ToList();  
			else
				return dataModel.Models.Values.ToList();
		}

		/// <summary>
		/// Regular models come first, then drafts; the capacity of 64 is only an initial size.
		/// </summary>
		public static List<ModelInfo> AllModels(this DataModel dataModel)
		{
			List<ModelInfo> ret = new List<ModelInfo>(64);
			ret.AddRange(dataModel.Models.Values);
			ret.AddRange(dataModel.DraftModels);
			return ret;
		}

		/// <summary>
		/// Selected entries from both collections, sorted by Position. OrderBy is stable, so two
		/// models with equal Position keep the order regular-then-draft.
		/// </summary>
		public static List<ModelInfo> SelectedModels(this DataModel dataModel)
		{
			List<ModelInfo> ret = new List<ModelInfo>(64);
			ret.AddRange(dataModel.Models.Values.Where(mdl => mdl.Selected));
			ret.AddRange(dataModel.DraftModels.Where(mdl => mdl.Selected));
			return ret.OrderBy(mdl => mdl.Position).ToList();
		}

		/// <summary>
		/// Same result as SelectedModels; callers that need the ordered working set use this name.
		/// </summary>
		public static List<ModelInfo> ModelsOrdered(this DataModel dataModel)
		{
			return dataModel.SelectedModels();
		}

		public static List<ModelInfo> DuplicatedModels(this DataModel dataModel)
		{
			return dataModel.AllModels().Where(m => m.Duplicated).ToList();
		}

		/// <summary>
		/// Filters AllModels to entries flagged Duplicated whose Refkey equals RefKey exactly.
		/// </summary>
		public static List<ModelInfo> DuplicatedModels(this DataModel dataModel, string RefKey)
		{
			return dataModel.AllModels().Where(m => m.Duplicated && m.Refkey == RefKey).ToList();
		}

		/// <summary>
		/// Each category reports only its first match, so targets holds at most three entries, such
		/// as "Model [Frame]" and "Rule [Exp_1]". Only selected models are searched.
		/// </summary>
		public static bool IsVariableInUse(this DataModel dataModel, string varName, out List<string> targets)
		{
			targets = new List<string>();
			var mdlFound = dataModel.SelectedModels().FirstOrDefault(mdl => mdl.IsVariableInUse(varName));
			if (mdlFound != null)
			{
				targets.Add("Model [" + mdlFound.Name + "]");
			}
			var ruleFound = dataModel.Rules.FirstOrDefault(r => r.IsVariableInUse(varName));
			if (ruleFound != null)
			{
				targets.Add("Rule [" + ruleFound.Name + "]");
			}
			var inputFound = dataModel.Inputs.FirstOrDefault(i => i.IsVariableInUse(varName));
			if (inputFound != null)
			{
				targets.Add("Input [" + inputFound.Name + "]");
			}
			return targets.Count > 0;
		}

		/// <summary>
		/// Lets the caller control how a name is rewritten inside one expression; when no callback
		/// is given every substring occurrence is replaced with string.Replace.
		/// </summary>
		public delegate string ReplaceVariableCallBackDelegate(string expression, string oldVarName, string newVarName);

		/// <summary>
		/// The total counts rewritten properties, not occurrences: renaming "Len" to "Length" in
		/// one action expression "Len2+Len" yields "Length2+Length" and adds 1. Unselected models
		/// are not touched.
		/// </summary>
		public static int ReplaceVariable(this DataModel dataModel, string oldVarName, string newVarName, ReplaceVariableCallBackDelegate ReplaceVariableCallBack = null)
		{
			int replace = 0;
			dataModel.SelectedModels().ForEach(mdl =>
			{
				replace += mdl.ReplaceVariable(oldVarName, newVarName, ReplaceVariableCallBack);
			});
			dataModel.Rules.ForEach(rul =>
			{
				replace += rul.ReplaceVariable(oldVarName, newVarName, ReplaceVariableCallBack);
			});
			dataModel.Inputs.ForEach(inp =>
			{
				replace += inp.ReplaceVariable(oldVarName, newVarName, ReplaceVariableCallBack);
			});
			return replace;
		}

		/// <summary>
		/// Looks for any string that starts with the resource's moniker, checking input images,
		/// value images and then actions of selected models, and reports the first place found; for
		/// a resource named "logo.png" the moniker is "{F:logo.png}".
		/// </summary>
		public static bool IsResourceInUse(this DataModel dataModel , FileResourceItem resource, out string whereUsed)
		{
			whereUsed = "";
			var fileMoniker = resource.FileMoniker();
			//Search in InputField Values/Image
			foreach (var inpField in dataModel.Inputs)
			{
				if (!string.IsNullOrEmpty(inpField.Image) && inpField.Image.StartsWith(fileMoniker))
				{
					whereUsed = string.Format("Input field {0} / Image", inpField.Name);
					return true;
				}
				if (inpField.Values != null)
				{
					foreach (var value in inpField.Values)
					{
						if (!string.IsNullOrEmpty(value.Image) && value.Image.StartsWith(fileMoniker))
						{
							whereUsed = string.Format("Input field {0} Value {1} / Image", inpField.Name, value.Value);
							return true;
						}
					}
				}
			}
			//Search in Model Actions / Ref Entity
			var models = dataModel.SelectedModels();
			foreach (var model in models)
			{
				// Reads ModelActions without a null check, so each selected model is expected to
				// carry an action list.
				foreach (var action in model.ModelActions)
				{
					if (!string.IsNullOrEmpty(action.RefEntity) && action.RefEntity.StartsWith(fileMoniker))
					{
						whereUsed = string.Format("Model [{0}] Action [{1}]", model.Name, action.Type.ToString());
						return true;
					}
				}
			}
			return false;
		}

		/// <summary>
		/// Any folder part of DraftFile is dropped and the comparison ignores case, so
		/// "C:\old\Sheet.DFT" finds a draft whose file is "D:\new\sheet.dft".
		/// </summary>
		public static ModelInfo GetDraftModelByFile(this DataModel dataModel, string DraftFile)
		{
			DraftFile = Path.GetFileName(DraftFile);
			return dataModel.DraftModels.FirstOrDefault(dm => string.Compare(dm.ShortFileName(), DraftFile, true) == 0); 
		}

		/// <summary>
		/// Finds the draft by Refkey. When a replacement file is supplied and its short name
		/// differs, the draft's File is set to the full new path and its Name to that file name
		/// without extension, then the same object is returned.
		/// </summary>
		public static ModelInfo GetDraftModelByKey(this DataModel dataModel, string ModelKey, string ReplaceDraftFile)
		{
			ModelInfo dmi = dataModel.DraftModels.FirstOrDefault(dm => dm.Refkey == ModelKey);
			if (dmi == null) return null;
			if (string.IsNullOrEmpty(ReplaceDraftFile)) return dmi;
			//We got a new File name from Solid Edge Addin.
			var buildDraftFile = Path.GetFileName(ReplaceDraftFile);   
			if (string.Compare(dmi.ShortFileName(), buildDraftFile, true) != 0) //Assume a change in draft sheet (ID in cfg).
			{
				dmi.SetModelFile(ReplaceDraftFile);
				dmi.SetModelName(Path.GetFileNameWithoutExtension(ReplaceDraftFile));
			}
			return dmi;
		}

		/// <summary>
		/// Requires at least one input, at least one selected model, and at least one selected
		/// model with an action.
		/// </summary>
		public static bool CanStartWithPlayer(this DataModel dataModel)
		{
			if (dataModel.Inputs.Count == 0) return false;
			if (dataModel.SelectedModels().Count == 0) return false;
			if (dataModel.ModelsOrdered().All(mi => mi.ModelActions.Count == 0)) return false;
			return true;
		}

		/// <summary>
		/// InputsOnly serializes just the Inputs list instead of the whole model; both forms are
		/// indented JSON.
		/// </summary>
		public static string AsJson(this DataModel dataModel, bool InputsOnly)
		{
			var setting = new JsonSerializerSettings();
			setting.Formatting = Newtonsoft.Json.Formatting.Indented;
			string ret;
			if (InputsOnly)
			{
				ret = JsonConvert.SerializeObject(dataModel.Inputs, setting);
			}
			else
			{
				ret = JsonConvert.SerializeObject(dataModel, setting);
			}
			return ret;
		}

		/// <summary>
		/// Writes the whole data model as indented JSON through UIUtil.SetClipboardData.
		/// </summary>
		public static void CopyToClipboard(this DataModel data)
		{
			var setting = new JsonSerializerSettings();
			setting.Formatting = Newtonsoft.Json.Formatting.Indented;
			string json = JsonConvert.SerializeObject(data, setting);
			UIUtil.SetClipboardData(json);
		}

		/// <summary>
		/// Fills empty IDs on regular models and their actions only; draft models are not visited
		/// here, while EnsureUniqueIDS covers both. No uniqueness check is made.
		/// </summary>
		public static void AssignMissingIDS(this DataModel data)
		{
			//Models and model actions can be missing.
			data.Models.Values.ToList().ForEach(m =>
			{
				if (string.IsNullOrEmpty(m.ID)) m.ID = CreateUniqueShortID();
				m.ModelActions.ForEach(a =>
				{
					if (string.IsNullOrEmpty(a.ID)) a.ID = CreateUniqueShortID();
				});
			});
		}

		/// <summary>
		/// Looks at model IDs and action IDs across regular and draft models alike.
		/// </summary>
		public static bool ExistID(this DataModel data, string ID)
		{
			foreach (var model in data.AllModels())
			{
				if(model.ID == ID) return true;
				if (model.ModelActions.Any(ma => ma.ID == ID)) return true;
			}
			return false;
		}

		/// <summary>
		/// Returns true only when nothing had to change. IDs are collected in walk order (regular
		/// models, then drafts, each model before its actions), so the first holder of an ID keeps
		/// it and later holders get a new one: two models both with ID "abc" leave the second
		/// renamed and the method returns false.
		/// </summary>
		public static bool EnsureUniqueIDS(this DataModel data)
		{
			int addedIDS = 0;
			HashSet<string> allIDS = new HashSet<string> ();
			//Models and model actions can be missing, but we need to ensure uniqueness.
			foreach (var model in data.AllModels())
			{
				//Add all Model and Action IDS to hashtable to see if anyone is duplicate.
				if (string.IsNullOrEmpty(model.ID))
				{
					model.ID = CreateUniqueShortID();
					addedIDS++;
				}

				if (allIDS.Contains(model.ID))
				{
					model.ID = CreateUniqueShortID();
					addedIDS++;
				}
				allIDS.Add(model.ID);
				foreach (var action in model.ModelActions)
				{
					if (string.IsNullOrEmpty(action.ID))
					{
						action.ID = CreateUniqueShortID();
						addedIDS++;
					}
					if (allIDS.Contains(action.ID))
					{
						action.ID = CreateUniqueShortID();
						addedIDS++;
					}
					allIDS.Add(action.ID);
				}
			}
			return addedIDS == 0;
		}

		/// <summary>
		/// Clears the Breakpointed flag on every action of every regular and draft model.
		/// </summary>
		public static void RemoveAllBreakpoints(this DataModel data)
		{
			data.AllModels().ForEach(m =>
			{
				m.ModelActions.ForEach(a =>
				{
					a.Breakpointed = false;
				});
			});
		}

		/// <summary>
		/// Positions 1, 5 and 3 give 6; an empty or missing list gives 0 rather than 1.
		/// </summary>
		public static int GetLastInputPosition(this DataModel data)
		{
			if (data.Inputs == null || data.Inputs.Count() == 0) return 0;
			return data.Inputs.Max(i => i.Position) + 1;
		}
		#region EXTENSIONS FOR ModelInfo class

		/// <summary>
		/// Looks the draft up by its old file name and sets Name to the new file name including its
		/// extension, then File to the full new path; returns null when no draft matches.
		/// </summary>
		public static ModelInfo RenameDraftModel(this DataModel data, string OldDraftFile, string NewDraftFile)
		{
			var model = data.GetDraftModelByFile(OldDraftFile);
			if (model == null) return null;
			var newModelName = System.IO.Path.GetFileName(NewDraftFile);
			model.SetModelName(newModelName);
			model.SetModelFile(NewDraftFile);
			return model;
		}

		/// <summary>
		/// Link IDs carry a type prefix ("MDL:", "INP:", "RUL:", "ACT:") so the kind of object can
		/// be told from the string alone.
		/// </summary>
		public static string LinkID(this ModelInfo model)
		{
			return "MDL:" + model.ID;
		}

		public static string ShortFileName(this ModelInfo model)
		{
			return Path.GetFileName(model.File);
		}

		public static string ModelFolder(this ModelInfo model)
		{
			return Path.GetDirectoryName(model.File);
		}
		
		//Updates the relative path of the model folder to 'BasePath'.
		public static void UpdateRelativePath(this ModelInfo model, string BasePath)
		{
			var sRelPath = CalculateRelativePath(model.ModelFolder(), BasePath);
			if (string.IsNullOrEmpty(sRelPath))
			{
				model.RelPath = string.Empty;
			}
			else model.RelPath = sRelPath;
		}

		/// <summary>
		/// An action uses the variable if its expression contains the name, or if any parameter
		/// value not starting with "{" contains it. This is a substring test, so "Len" also matches
		/// "Length".
		/// </summary>
		public static bool IsVariableInUse(this ModelInfo model, string varName)
		{
			return model.ModelActions.Any(act => act.Expression.SafeContains(varName) || act.Parameters != null &&
			act.Parameters.Any(par => !par.Value.StartsWith("{") && par.Value.SafeContains(varName)));
		}

		/// <summary>
		/// Mirrors IsVariableInUse: the expression and parameter values not starting with "{" are
		/// rewritten, and each changed property adds 1 to the count.
		/// </summary>
		public static int ReplaceVariable(this ModelInfo model, string oldVarName, string newVarName, DataModelExt.ReplaceVariableCallBackDelegate ReplaceVariableCallBack = null)
		{
			int replace = 0;
			model.ModelActions.ForEach(act =>
			{
				if (act.Expression.SafeContains(oldVarName))
				{
					if (ReplaceVariableCallBack == null) act.Expression = act.Expression.Replace(oldVarName, newVarName);
					else act.Expression = ReplaceVariableCallBack(act.Expression, oldVarName, newVarName);
					replace++;
				}
				if (act.Parameters != null)
				{
					// Iterating a snapshot of the keys lets the loop reassign Parameters[k]
					// without enumerating the collection it is changing.
					var keys = act.Parameters.Keys.Cast<string>().ToList(); //clone
					keys.ForEach(k =>
					{
						string val = act.Parameters[k];
						if (!val.StartsWith("{") && val.SafeContains(oldVarName))
						{
							if (ReplaceVariableCallBack == null) act.Parameters[k] = val.Replace(oldVarName, newVarName);
							else act.Parameters[k] = ReplaceVariableCallBack(val, oldVarName, newVarName);
							replace++;
						}
					});
				}
			});
			return replace;
		}

		public static bool IsMainAssemblyRefKey(this ModelInfo model)
		{
			return model.Refkey == DataModelExt.MainAsmKey;
		}

		public static bool IsMainOccurrenceRefKey(this ModelInfo model)
		{
			return model.Refkey == DataModelExt.MainOccKey;
		}

		public static bool IsMainAssemblyDrawing(this ModelInfo model)
		{
			if (model.IsDrawingModel())
			{
				return model.Refkey == DataModelExt.MainAsmKey;
			}
			return false;
		}

		/// <summary>
		/// True for a model with a non-empty Refkey that is neither main key and whose type is not
		/// part_int, assembly_int or drawing.
		/// </summary>
		public static bool IsOccurrenceRefKey(this ModelInfo model)
		{
			if (model == null) return false;
			if (string.IsNullOrEmpty(model.Refkey)) return false;
			if (model.IsMainAssemblyRefKey()) return false;
			if (model.IsMainOccurrenceRefKey()) return false;
			switch (model.Type)
			{
				case ModelInfo.EModelType.part_int:
				case ModelInfo.EModelType.assembly_int:
				case ModelInfo.EModelType.drawing:
					{
						return false;
					}
			}
			return true;
		}

		/// <summary>
		/// The main assembly key counts regardless of Type; otherwise only the assembly,
		/// assembly_alt and assembly_fam types qualify, so assembly_int does not.
		/// </summary>
		public static bool IsAssemblyModel(this ModelInfo model)
		{
			if (model.Refkey == DataModelExt.MainAsmKey) return true;
			switch (model.Type)
			{
				case ModelInfo.EModelType.assembly:
				case ModelInfo.EModelType.assembly_alt:
				case ModelInfo.EModelType.assembly_fam:
				{
						return true;
					}
			}
			return false;
		}

		public static bool IsDrawingModel(this ModelInfo model)
		{
			return model.Type == ModelInfo.EModelType.drawing;
		}

		public static string ExtendedRefKey(this ModelInfo model)
		{
			return model.ExtendedRefKey(false);
		}
		/// <summary>
		/// Drawings are keyed "DFT|" plus their file name, e.g. "DFT|frame.dft", or the full path
		/// when FullFileName is true; ModelExist and GetModelByKey only strip the prefix and match
		/// by short name. Other models simply return their Refkey.
		/// </summary>
		public static string ExtendedRefKey(this ModelInfo model, bool FullFileName)
		{
			//If its a drawing we use a new convention: 
			if (model.IsDrawingModel())
			{
				return "DFT|" + (FullFileName ? model.File : model.ShortFileName());
			}
			return model.Refkey;
		}

		/// <summary>
		/// Sets the name of the model.
		/// </summary>
		/// <param name="model"></param>
		/// <param name="newModelName">The file name without path</param>
		public static void SetModelName(this ModelInfo model, String newModelName)
		{
			// An empty name throws; an unchanged name leaves the property untouched.
			if (string.IsNullOrEmpty(newModelName))
			{
				throw new ArgumentNullException("Cannot set model name to null.");
			}
			if (!SafeUtil.IsSameString(model.Name, newModelName))
			{
				model.Name = newModelName;
			}
		}

		public static void SetModelFile(this ModelInfo model, String newModelFile)
		{
			if (!SafeUtil.IsSameString(model.File, newModelFile))
			{
				model.File = newModelFile;
			}
		}

		public static void SetModelType(this ModelInfo model, ModelInfo.EModelType newModelType)
		{
			if (!(model.Type == newModelType))
			{
				model.Type = newModelType;
			}
		}

		public static bool IsInternalComponent(this ModelInfo model)
		{
			// Null-safe: a null model yields false through both halves of the test.
			bool bRet = (model != null && model.Type == ModelInfo.EModelType.assembly_int) || (model?.Type == ModelInfo.EModelType.part_int);
			return bRet;
		}
		/// <summary>
		/// Tries to locate the model's file and updates File and RelPath on success, returning
		/// false when every attempt fails. IsFileMissing is set to true up front, and each later
		/// step runs only while it is still true, so the first hit wins. Example: File
		/// "D:\old\p.par", RelPath "sub", AsmPath "E:\asm" tries D:\old\p.par, then
		/// E:\asm\sub\p.par, then E:\asm\p.par, then a recursive search below E:\asm.
		/// </summary>
		public static bool CheckAndResolveFile(this ModelInfo model, string AsmPath)
		{
			string sAltName;
			var bPathFound = false;
			string sFileNameWithoutFamilyName = PathUtil.StripFamilyName(model.File);
			var Fname = Path.GetFileName(sFileNameWithoutFamilyName);
			// RelPath is captured before any attempt, because UpdateRelativePath overwrites it
			// when a file is found.
			string sRelPath = model.RelPath;
			model.IsFileMissing = true;
			// Steps [4] to [6] run only when AsmPath names an existing folder; step [3] works with
			// the stored path alone.
			if (!string.IsNullOrEmpty(AsmPath))
			{
				bPathFound = Directory.Exists(AsmPath);
			}

			//[3]First try 'Regular' path: Full Path in 'FileName'
			if (model.IsFileMissing)
			{
				sAltName = sFileNameWithoutFamilyName;
				if (File.Exists(sAltName))
				{
					//File found
					model.IsFileMissing = false;
					model.File = sAltName;
					model.UpdateRelativePath(AsmPath);
				}
			}

			//[4] Try to guess a relative path from regular path information
			if (model.IsFileMissing && bPathFound && (!string.IsNullOrEmpty(sRelPath)))
			{
				sAltName = Path.Combine(AsmPath, sRelPath, Fname);
				if (File.Exists(sAltName))
				{
					//File found.
					model.IsFileMissing = false;
					model.File = sAltName;
					model.UpdateRelativePath(AsmPath);
				}
			}

			//[5]Second guess of path: Using the same path in Assembly File location
			if (model.IsFileMissing && bPathFound)
			{
				sAltName = Path.Combine(AsmPath, Fname);
				if (File.Exists(sAltName))
				{
					//File found.
					model.IsFileMissing = false;
					model.File = sAltName;
					model.UpdateRelativePath(AsmPath);
				}
			}

			//[6]Next: Try to search more widely...
			if (model.IsFileMissing && bPathFound)
			{
				string[] AllpathsFileName;
				//[6.1]  --- Search recursive sub-folders and take first file ---
				AllpathsFileName = Directory.GetFiles(AsmPath, Fname, SearchOption.AllDirectories);
				if (AllpathsFileName.Length > 0)
				{
					// When AsmPath is absolute the returned entry is a rooted path, and
					// Path.Combine then returns it unchanged.
					sAltName = Path.Combine(AsmPath, AllpathsFileName[0]);
					if (File.Exists(sAltName))
					{
						//File found.
						model.IsFileMissing = false;
						model.File = sAltName;
						model.UpdateRelativePath(AsmPath);
					}
				}
			}
			//All paths fail - will be handled at higher level.
			return (!model.IsFileMissing);
		}

		/// <summary>
		/// Returns null for an empty ID or when no action matches.
		/// </summary>
		public static ModelAction GetActionByID(this ModelInfo model, string actionID)
		{
			if (string.IsNullOrEmpty(actionID)) return null;
			return model.ModelActions.FirstOrDefault<ModelAction>(a => a.ID == actionID);
		}
		#endregion

		#region RESOURCE METHODS
		/// <summary>
		/// Tests only the "{F:" prefix and closing brace; the name inside is not checked against
		/// the resources.
		/// </summary>
		public static bool IsResourceFileMoniker(this DataModel dataModel, string resFileName)
		{
			return resFileName.StartsWith("{F:") && resFileName.EndsWith("}");
		}

		/// <summary>
		/// Reads the whole file into memory and stores it Base64-encoded under its file name. A
		/// name that already exists (compared ignoring case) either throws or, with replaceIfExist,
		/// is removed so the new item is appended at the end of Resources.
		/// </summary>
		public static FileResourceItem AddResourceFile(this DataModel dataModel, string FilePath, bool replaceIfExist)
		{
			if (!File.Exists(FilePath))
			{
				throw new FileNotFoundException();
			}
			long fileSize = new FileInfo(FilePath).Length;
			byte[] fileContent = File.ReadAllBytes(FilePath);
			var newFileItem = new FileResourceItem();
			newFileItem.Name = Path.GetFileName(FilePath);
			newFileItem.Source = FilePath;
			newFileItem.Size = fileSize;
			newFileItem.Content = Convert.ToBase64String(fileContent);

			var existFileItem = dataModel.FindResourceFile(newFileItem.Name);
			if (existFileItem != null)
			{
				if (replaceIfExist)
				{
					dataModel.Resources.Remove(existFileItem);
				}
				else
				{
					throw new ArgumentException("This file is already present as resource. Delete it first.");
				}
			}
			dataModel.Resources.Add(newFileItem);
			return newFileItem;
		}

		/// <summary>
		/// Accepts either a plain name or a moniker: "{F:logo.png}" has length 12, so Substring(3,
		/// 8) gives "logo.png". Matching ignores case.
		/// </summary>
		public static FileResourceItem FindResourceFile(this DataModel dataModel, string resFileName)
		{
			if (string.IsNullOrEmpty(resFileName)) return null;
			//Ignore {F:.. } brackets
			if (resFileName.StartsWith("{F:") && resFileName.EndsWith("}"))
			{
				resFileName = resFileName.Substring(3, resFileName.Length - 4);
			}
			var fileItem = dataModel.Resources.FirstOrDefault(f =>
			{
				return string.Compare(f.Name, resFileName, true) == 0;
			});
			return fileItem;
		}

		public static byte[] GetFileResourceBytes(this DataModel dataModel, string resFileName)
		{
			var fileItem = dataModel.FindResourceFile(resFileName);
			if (fileItem == null) return null;
			return fileItem.GetFileResourceBytes();
		}

		/// <summary>
		/// Only png, bmp, gif and jpg names are decoded; the extension is read from the string as
		/// passed, before FindResourceFile strips any moniker braces.
		/// </summary>
		public static Image GetFileResourceImage(this DataModel dataModel, string resFileName)
		{
			switch (Path.GetExtension(resFileName.ToLowerInvariant()))
			{
				case ".png":
				case ".bmp":
				case ".gif":
				case ".jpg":
					break;
				default:
					return null;
			}
			var fileItem = dataModel.FindResourceFile(resFileName);
			if (fileItem == null) return null;
			byte[] ImageBytes = Convert.FromBase64String(fileItem.Content);
			// GDI+ requires the source stream to stay open for the lifetime of an Image created
			// with Image.FromStream, so the stream is handed over rather than closed here.
			MemoryStream ms = new MemoryStream(ImageBytes);
			{
				return Image.FromStream(ms);
			}
		}

		/// <summary>
		/// resExt is compared with the lower-case extension without its dot, so "png" or "PNG"
		/// finds "logo.png" but ".png" finds nothing.
		/// </summary>
		public static List<FileResourceItem> FindResourcesByExt(this DataModel dataModel, string resExt)
		{
			if (string.IsNullOrEmpty(resExt)) return null;
			return dataModel.Resources.Where(f => f.FileExtension() == resExt.ToLower()).ToList();
		}

		public static string FileMoniker(this FileResourceItem res)
		{
			return "{F:" + res.Name + "}";
		}

		/// <summary>
		/// twoRows puts the formatted size on a second line; otherwise it follows the name in
		/// parentheses.
		/// </summary>
		public static string FileWithSize(this FileResourceItem res, bool twoRows)
		{
			if (twoRows)
			{
				return res.Name + "\n" + UIUtil.FormatSize(res.Size);
			}
			else
			{
				return res.Name + " (" + UIUtil.FormatSize(res.Size) + ")";
			}
		}

		/// <summary>
		/// "Logo.PNG" gives "png"; a name without an extension gives an empty string.
		/// </summary>
		public static string FileExtension(this FileResourceItem res)
		{
			return Path.GetExtension(res.Name).ToLowerInvariant().TrimStart(".".ToCharArray());
		}

		public static bool IsImageResource(this FileResourceItem fItem)
		{
			switch (fItem.FileExtension())
			{
				case "png":
				case "jpg":
				case "gif":
				case "bmp":
				{
						return true;
					}
			}
			return false;
		}

		public static bool IsSolidEdgeResource(this FileResourceItem fItem)
		{
			switch (fItem.FileExtension())
			{
				case "asm":
				case "par":
				case "psm":
				case "dft":
				case "pwd":
				{
						return true;
					}
			}
			return false;
		}

		/// <summary>
		/// Decodes the Base64 content and builds an image for png, jpg, gif and bmp; other
		/// extensions return null.
		/// </summary>
		public static Image GetFileResourceImage(this FileResourceItem fItem)
		{
			byte[] ImageBytes = Convert.FromBase64String(fItem.Content);
			MemoryStream ms = new MemoryStream(ImageBytes);
			{
				switch (fItem.FileExtension())
				{
					case "png":
					case "jpg":
					case "gif":
					{
							return Image.FromStream(ms);
					}
					case "bmp":
					{
							return Image.FromStream(ms);
						}
				}
			}
			return null;
		}

		public static byte[] GetFileResourceBytes(this FileResourceItem fItem)
		{
			return Convert.FromBase64String(fItem.Content);
		}

		/// <summary>
		/// Without overwrite an existing target file is left alone and false is returned.
		/// </summary>
		public static bool SaveAs(this FileResourceItem fItem, string targetFile, bool overwrite)
		{
			if (!overwrite)
			{
				if (File.Exists(targetFile)) return false;
			}
			File.WriteAllBytes(targetFile, fItem.GetFileResourceBytes());
			return true;
		}

		/// <summary>
		/// Writes the resource into a "DesignConfig" folder under the user's temp path, using the
		/// resource name as file name. Without overwrite a copy created less than an hour ago is
		/// reused as is: one written 30 minutes ago is returned unchanged, one written two hours
		/// ago is rewritten.
		/// </summary>
		public static string SaveAsTempFile(this FileResourceItem fItem, bool readOnly, bool overwrite)
		{
			var tempDir = Path.Combine(Path.GetTempPath(), "DesignConfig");
			if (!Directory.Exists(tempDir))
			{
				Directory.CreateDirectory(tempDir);
			}
			var tempFile = Path.Combine(tempDir, fItem.Name);
			if (File.Exists(tempFile))
			{
				if (!overwrite)
				{
					//Under 1 hour? Just return file path.
					var creationTime = File.GetCreationTime(tempFile);
					if ((DateTime.Now - creationTime).TotalSeconds < 3600) return tempFile;
				}
				// Attributes are reset first because File.Delete fails on a read-only file, and
				// earlier calls may have marked the copy read-only.
				File.SetAttributes(tempFile, FileAttributes.Normal);
				File.Delete(tempFile);
			}
			File.WriteAllBytes(tempFile, fItem.GetFileResourceBytes());
			if (readOnly)
			{
				File.SetAttributes(tempFile, FileAttributes.ReadOnly);
			}
			return tempFile;
		}
		#endregion

		#region EXTENSIONS FOR InputField CLASS
		public static string LinkID(this InputField input)
		{
			return "INP:" + input.Name;
		}

		/// <summary>
		/// Suppressed inputs are left out; the rest are sorted by Position.
		/// </summary>
		public static List<InputField> InputsOrdered(this DataModel data)
		{
			return data.Inputs.Where(fld=>!fld.Suppressed).OrderBy(fld => fld.Position).ToList();
		}

		//Allow variabilized name to be found too
		public static InputField GetFieldByName(this DataModel data, string name)
		{
			return data.Inputs.FirstOrDefault(f => string.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase)
			 								|| string.Equals(f.VariabilizedName(), name, StringComparison.OrdinalIgnoreCase));
		}

		//To show the initial value button
		public static bool InputHasInitialValues(this DataModel data)
		{
			if (data.FieldsWithInitalValueExp().Count > 0) return true;
			if (data.FieldsWithPreselTags().Count > 0) return true;
			return false;
		}

		//To determine if an eval btn should be shown.
		public static bool InputHasImpliedValues(this DataModel data)
		{
			return data.FieldsWithImpliedValueExp().Count > 0;
		}

		//Rule 2 - Validation
		public static List<InputField> FieldsWithInitalValueExp(this DataModel data)
		{
			return data.Inputs.Where(f => !string.IsNullOrEmpty(f.InitialValue)).ToList();
		}

		//Rule 2 - Preselection Tags
		public static List<InputField> FieldsWithPreselTags(this DataModel data)
		{
			// Tags is tested by substring, so any value whose tag string contains "PRESEL" counts.
			return data.Inputs.Where(f => f.HasValues() && f.Values.Any(val => val.Tags.Contains("PRESEL"))).ToList();
		}

		//Rule 2 - Dynamic Images
		public static List<InputField> FieldsWithDynImageTag(this DataModel data)
		{
			// Options is tested by substring here, whereas HasOption goes through
			// TagsUtil.IsTagInString.
			return data.Inputs.Where(f => !string.IsNullOrEmpty(f.Options) && f.Options.Contains("DYNIMAGE")).ToList();
		}

		//Rule 3 - Calc. Implied Values
		public static List<InputField> FieldsWithImpliedValueExp(this DataModel data)
		{
			// A field counts when it has an implied-value expression or at least one value with a
			// SelectRule.
			return data.Inputs.Where(f => !string.IsNullOrEmpty(f.ImpliedValue) || f.ValuesWithSelectExp().Any()).ToList();
		}

		//Rule 4 - Dependent Fields
		public static List<InputField> FieldsWithVisibilityExp(this DataModel data, bool IncludeValuesVisExp)
		{
			if (IncludeValuesVisExp)
			{
				return data.Inputs.Where(f => !string.IsNullOrEmpty(f.VisibleRule) || f.ValuesWithVisibilityExp().Count > 0).ToList();
			}
			else
			{
				return data.Inputs.Where(f => !string.IsNullOrEmpty(f.VisibleRule)).ToList();
			}
		}

		//Rule 5 - Validations
		public static List<InputField> FieldsWithValidationExp(this DataModel data)
		{
			return data.Inputs.Where(f => !string.IsNullOrEmpty(f.ValidateRule)).ToList();
		}

		/// <summary>
		/// Only dropdowns and string-typed checkboxes need a list of values; a null field needs
		/// none.
		/// </summary>
		public static bool NeedValues(this InputField field)
		{
			if (field == null) return false;
			if (field.ControlType == InputField.EFieldControlType.dropdown) return true;
			if (field.ControlType == InputField.EFieldControlType.checkbox && field.DataType == InputField.EFieldDataType.@string) return true;
			return false;
		}

		public static bool HasOption(this InputField field, string tag)
		{
			if (string.IsNullOrEmpty(field.Options)) return false;
			return TagsUtil.IsTagInString(field.Options, tag);
		}

		public static bool HasValues(this InputField field)
		{
			if (field.Values == null) return false;
			return field.Values.Count > 0;
		}

		public static bool HasImages(this InputField field)
		{
			if (field.Values == null) return false;
			return field.Values.Any(val => !string.IsNullOrEmpty(val.Image));
		}

		/// <summary>
		/// A JSON round trip produces independent copies of the values, so the clone can be edited
		/// and later written back with ValuesCopyFrom.
		/// </summary>
		public static List<FieldValue> ValuesClone(this InputField field)
		{
			var cloned_json = JsonConvert.SerializeObject(field.Values);
			return (List<FieldValue>)JsonConvert.DeserializeObject(cloned_json, field.Values.GetType());
		}

		/// <summary>
		/// Clears the field's list and adds the given objects themselves; passing null or an empty
		/// list leaves the field with no values.
		/// </summary>
		public static void ValuesCopyFrom(this InputField field, List<FieldValue> values)
		{
			field.Values.Clear();
			if (values != null && values.Any()) field.Values.AddRange(values);
		}

		/// <summary>
		/// One value per entry, with null entries stored as empty strings; a null list still clears
		/// existing values.
		/// </summary>
		public static void ValuesImportFromList(this InputField field, string[] list)
		{
			field.Values.Clear();
			if (list == null) return;
			foreach (var item in list)
			{
				var val = new FieldValue();
				val.Value = item ?? string.Empty;
				field.Values.Add(val);
			}
		}

		/// <summary>
		/// Columns map in order to Value, Prompt, Image, EnableRule and Tags; extra columns are
		/// ignored, empty rows skipped, and with hasHeader only the first row is dropped. The row
		/// {"10", "Ten"} gives Value "10" and Prompt "Ten" with the other properties at their
		/// defaults.
		/// </summary>
		public static void ValuesImportFromTable(this InputField field, string[][] table, bool hasHeader)
		{
			field.Values.Clear();
			if (table == null) return;
			foreach (var row in table)
			{
				if (hasHeader)
				{
					hasHeader = false;
					continue;
				}
				if (row.Length == 0) continue;
				var val = new FieldValue();
				if (row.Length >= 1) val.Value = row[0] ?? string.Empty;
				if (row.Length >= 2) val.Prompt = row[1] ?? string.Empty;
				if (row.Length >= 3) val.Image = row[2] ?? string.Empty;
				if (row.Length >= 4) val.EnableRule = row[3] ?? string.Empty;
				if (row.Length >= 5) val.Tags = row[4] ?? string.Empty;
				field.Values.Add(val);
			}
		}

		public static List<FieldValue> ValuesWithVisibilityExp(this InputField field)
		{
			if (!field.HasValues()) return new List<FieldValue>();
			return field.Values.Where(v => !string.IsNullOrEmpty(v.EnableRule)).ToList();
		}

		public static List<FieldValue> ValuesWithSelectExp(this InputField field)
		{
			if (!field.HasValues()) return new List<FieldValue>();
			return field.Values.Where(v => !string.IsNullOrEmpty(v.SelectRule)).ToList();
		}

		public static List<FieldValue> ValuesWithTags(this InputField field, string tag)
		{
			if (!field.HasValues()) return new List<FieldValue>();
			return field.Values.Where(v => !string.IsNullOrEmpty(v.Tags) && v.Tags.Contains(tag)).ToList();
		}

		/// <summary>
		/// Checks the four field expressions and each value's EnableRule by substring.
		/// </summary>
		public static bool IsVariableInUse(this InputField field, string varName)
		{
			if (field.ValidateRule.SafeContains(varName)) return true;
			if (field.VisibleRule.SafeContains(varName)) return true;
			if (field.InitialValue.SafeContains(varName)) return true;
			if (field.ImpliedValue.SafeContains(varName)) return true;
			if (field.HasValues())
			{
				if (field.Values.Any(v => v.EnableRule.SafeContains(varName))) return true;
			}
			return false;
		}

		/// <summary>
		/// Rewrites the same properties IsVariableInUse checks, adding 1 per changed property,
		/// including each value's EnableRule.
		/// </summary>
		public static int ReplaceVariable(this InputField field, string oldVarName, string newVarName, DataModelExt.ReplaceVariableCallBackDelegate ReplaceVariableCallBack = null)
		{
			int replace = 0;
			if (field.ValidateRule.SafeContains(oldVarName))
			{
				if (ReplaceVariableCallBack == null) field.ValidateRule = field.ValidateRule.Replace(oldVarName, newVarName);
				else field.ValidateRule = ReplaceVariableCallBack(field.ValidateRule, oldVarName, newVarName);
				replace++;
			}
			if (field.VisibleRule.SafeContains(oldVarName))
			{
				if (ReplaceVariableCallBack == null) field.VisibleRule = field.VisibleRule.Replace(oldVarName, newVarName);
				else field.VisibleRule = ReplaceVariableCallBack(field.VisibleRule, oldVarName, newVarName);
				replace++;
			}
			if (field.InitialValue.SafeContains(oldVarName))
			{
				if (ReplaceVariableCallBack == null) field.InitialValue = field.InitialValue.Replace(oldVarName, newVarName);
				else field.InitialValue = ReplaceVariableCallBack(field.InitialValue, oldVarName, newVarName);
				replace++;
			}
			if (field.ImpliedValue.SafeContains(oldVarName))
			{
				if (ReplaceVariableCallBack == null) field.ImpliedValue = field.ImpliedValue.Replace(oldVarName, newVarName);
				else field.ImpliedValue = ReplaceVariableCallBack(field.ImpliedValue, oldVarName, newVarName);
				replace++;
			}
			if (field.HasValues())
			{
				field.Values.ForEach(val =>
				{
					if (val.EnableRule.SafeContains(oldVarName))
					{
						if (ReplaceVariableCallBack == null) val.EnableRule = val.EnableRule.Replace(oldVarName, newVarName);
						else val.EnableRule = ReplaceVariableCallBack(val.EnableRule, oldVarName, newVarName);
						replace++;
					}
				});
			}
			return replace;
		}

		public static bool IsNumericDataType(this InputField field)
		{
			return field.DataType == InputField.EFieldDataType.@double || field.DataType == InputField.EFieldDataType.integer;
		}

		public static string VariabilizedName(this InputField field)
		{
			return RuleUtil.Variabilize(field.Name);
		}

		/// <summary>
		/// Maps the separator type to the characters used when splitting an external data file;
		/// "spaces" covers both space and tab, and automatic gives an empty string.
		/// </summary>
		public static string GetDatafileSeparator(InputField.EExternalFieldSepType eSep)
		{
			switch (eSep)
			{
				case InputField.EExternalFieldSepType.automatic:
					return "";
				case InputField.EExternalFieldSepType.semicolon:
					return ";";
				case InputField.EExternalFieldSepType.comma:
					return ",";
				case InputField.EExternalFieldSepType.spaces:
					return " \t";
				case InputField.EExternalFieldSepType.pipes:
					return "|";
				default:
					return string.Empty;
			}
		}

		/// <summary>
		/// Reverse mapping: a single space, a single tab or " \t" all mean spaces, and an empty or
		/// unknown string falls back to automatic, so spaces round-trips through " \t".
		/// </summary>
		public static InputField.EExternalFieldSepType GetDatafileSeparator(string sSep)
		{
			switch (sSep)
			{
				case "":
					return InputField.EExternalFieldSepType.automatic;
				case ";":
					return InputField.EExternalFieldSepType.semicolon;
				case ",":
					return InputField.EExternalFieldSepType.comma;
				case " ":
				case "\t":
				case " \t":
					return InputField.EExternalFieldSepType.spaces;
				case "|":
					return InputField.EExternalFieldSepType.pipes;
				default:
					return InputField.EExternalFieldSepType.automatic;
			}
		}

		#endregion

		#region EXTENSIONS FOR ModelInfo CLASS
		/// <summary>
		/// A JSON round trip gives independent copies of the actions.
		/// </summary>
		public static List<ModelAction> ModelActionsClone(this ModelInfo model)
		{
			return (List<ModelAction>)JsonConvert.DeserializeObject(JsonConvert.SerializeObject(model.ModelActions), model.ModelActions.GetType());
		}

		/// <summary>
		/// The copy is a JSON deep clone with the same Refkey and ID as the source and is flagged
		/// Duplicated, which is how DuplicatedModels later finds it by Refkey.
		/// </summary>
		public static ModelInfo CreateDuplicate(this ModelInfo model, bool ClearActions)
		{
			var cloned_json = JsonConvert.SerializeObject(model);
			var newModel = (ModelInfo)JsonConvert.DeserializeObject(cloned_json, model.GetType());
			if (ClearActions)
			{
				//We need to clear the model actions ... because we cannot duplicate them phisically.
				newModel.ModelActions.Clear();
			}
			newModel.Duplicated = true;
			return newModel;
		}

		/// <summary>
		/// Creates the list when missing, then holds the given action objects themselves.
		/// </summary>
		public static void ModelActionsCopyFrom(this ModelInfo model, List<ModelAction> actions)
		{
			if (model.ModelActions == null) model.ModelActions = new List<ModelAction>();
			else model.ModelActions.Clear();
			if (actions != null && actions.Any()) model.ModelActions.AddRange(actions);
		}

		/// <summary>
		/// Requires at least one action, since Max throws on an empty sequence.
		/// </summary>
		public static int ModelActionsMaxIndent(this ModelInfo model)
		{
			return model.ModelActions.Max(act => act.Indent);
		}

		#endregion

		#region EXTENSIONS FOR RuleItem CLASS
		public static string LinkID(this RuleItem rule)
		{
			return "RUL:" + rule.Name;
		}

		/// <summary>
		/// Starts from the type's "&lt;Prefix&gt;_1" name and calls UIUtil.IncrementString until no
		/// existing rule name matches ignoring case; a rule type not listed starts from an empty
		/// string.
		/// </summary>
		public static string CreateUniqueRuleName(this DataModel dataModel, RuleItem.ERuleType ruleType)
		{
			var names = dataModel.Rules.Select(rule => rule.Name).Distinct().ToList();
			string newName = string.Empty;
			switch (ruleType)
			{
				case RuleItem.ERuleType.varbinding:
					newName = "Var_1"; break;
				case RuleItem.ERuleType.propbinding:
					newName = "Prop_1"; break;
				case RuleItem.ERuleType.expression:
					newName = "Exp_1"; break;
				case RuleItem.ERuleType.condtable:
					newName = "Cond_1"; break;
				case RuleItem.ERuleType.truthtable:
					newName = "Truth_1"; break;
				case RuleItem.ERuleType.renamerule:
					newName = "Name_1"; break;
			}
			while (names.Contains(newName, StringComparer.OrdinalIgnoreCase))
			{
				UIUtil.IncrementString(ref newName);
			}
			return newName;
		}

		public static RuleItem GetRuleByName(this DataModel dataModel, string ruleName)
		{
			var rules = dataModel.Rules;
			var ruleFound = rules.Find(r => String.Equals(r.Name, ruleName, StringComparison.OrdinalIgnoreCase));
			return ruleFound;
		}


		/// <summary>
		/// Builds a readable line from the rule type, such as the variable or property with "@" and
		/// the model's short file name; an unknown model reads as CommonStrings.Unknown, and rule
		/// types not listed, or a missing rule, give an empty string.
		/// </summary>
		public static string GlobalRuleAutoDescription(this DataModel dataModel, string ruleName)
		{
			string sDescr = "";
			var ruleFound = dataModel.GetRuleByName(ruleName);
			if (ruleFound == null) return sDescr;
			ModelInfo model = dataModel.GetModelByKey(ruleFound.ModelRef);
			string asmName = model?.Name ?? CommonStrings.Unknown;
			string mdlName = model?.ShortFileName() ?? CommonStrings.Unknown;
			switch (ruleFound.RuleType)
			{
				case RuleItem.ERuleType.varbinding:
					sDescr = CommonStrings.Variable + " [" + ruleFound.VarRef + "@" + mdlName + "]"; break;
				case RuleItem.ERuleType.propbinding:
					sDescr = CommonStrings.Property + " [" + ruleFound.PropRef + "@" + mdlName + "]"; break;
				case RuleItem.ERuleType.expression:
					sDescr = CommonStrings.Expression + " [" + ruleFound.SimpleExp + "]"; break;
				case RuleItem.ERuleType.truthtable:
					sDescr = $"Truth Table with {ruleFound.ConditionsCount()} row(s)"; break;
				case RuleItem.ERuleType.condtable:
					sDescr = $"Condition Table with {ruleFound.ConditionsCount()} row(s)"; break;
			}
			return sDescr;
		}

		public static int ConditionsCount(this RuleItem ruleItem)
		{
			if (ruleItem.Conditions == null) return 0;
			return ruleItem.Conditions.Count;
		}

		public static RuleItem Clone(this RuleItem ruleItem)
		{
			var cloned_json = JsonConvert.SerializeObject(ruleItem);
			return (RuleItem)JsonConvert.DeserializeObject(cloned_json, ruleItem.GetType());
		}

		/// <summary>
		/// Copies the listed rule properties onto this rule; properties not listed keep their
		/// current values.
		/// </summary>
		public static void CopyFrom(this RuleItem ruleItem, RuleItem rule)
		{
			ruleItem.Name = rule.Name;
			ruleItem.ModelRef = rule.ModelRef;
			ruleItem.RuleType = rule.RuleType;
			ruleItem.DataType = rule.DataType;
			ruleItem.PropRef = rule.PropRef;
			ruleItem.VarRef = rule.VarRef;
			ruleItem.VarUom = rule.VarUom;
			ruleItem.SimpleExp = rule.SimpleExp;
			ruleItem.Columns = rule.Columns;
			ruleItem.Conditions = rule.Conditions;
		}

		/// <summary>
		/// Returns an empty list when the rule has no conditions.
		/// </summary>
		public static List<ConditionRow> ConditionsByType(this RuleItem ruleItem, ConditionRow.ECondRowType rowType)
		{
			List<ConditionRow> filtered = new List<ConditionRow>();
			if (ruleItem.Conditions == null) return filtered;
			return ruleItem.Conditions.FindAll(row => row.RowType == rowType);
		}

		public static int ColumnsCount(this ConditionRow condRow)
		{
			if (condRow.Columns == null) return 0;
			return condRow.Columns.Count;
		}

		/// <summary>
		/// A boolean row with expression "x&gt;1" and operator "AND" reads "COND
		/// [x&gt;1]&lt;AND&gt;"; input and output rows append their column count when it is above
		/// zero.
		/// </summary>
		public static string Description(this ConditionRow condRow)
		{
			switch (condRow.RowType)
			{
				case ConditionRow.ECondRowType.boolean:
					return "COND [" + condRow.Expression + "]" + (string.IsNullOrEmpty(condRow.Operator) ? "" : "<" + condRow.Operator + ">");
				case ConditionRow.ECondRowType.inrow:
					return "IN [" + condRow.Expression + "]" + (condRow.ColumnsCount() > 0 ? "<" + condRow.ColumnsCount().ToString() + " col(s)>" : "");
				case ConditionRow.ECondRowType.outrow:
					return "OUT [" + condRow.Expression + "]" + (condRow.ColumnsCount() > 0 ? "<" + condRow.ColumnsCount().ToString() + " col(s)>" : "");
			}
			return "";
		}

		/// <summary>
		/// A rule whose name equals varName reports false, and ReplaceVariable returns 0 for it, so
		/// that rule is never counted or rewritten for its own name.
		/// </summary>
		public static bool IsVariableInUse(this RuleItem rule, string varName)
		{
			if (rule.Name == varName) return false;
			if (rule.SimpleExp.SafeContains(varName)) return true;
			if (rule.Conditions != null)
			{
				if (rule.Conditions.Any(cond => cond.Expression.SafeContains(varName))) return true;
			}
			return false;
		}

		public static int ReplaceVariable(this RuleItem rule, string oldVarName, string newVarName, DataModelExt.ReplaceVariableCallBackDelegate ReplaceVariableCallBack = null)
		{
			int replace = 0;
			if (rule.Name == oldVarName) return 0;
			if (rule.SimpleExp.SafeContains(oldVarName))
			{
				if (ReplaceVariableCallBack == null) rule.SimpleExp = rule.SimpleExp.Replace(oldVarName, newVarName);
				else rule.SimpleExp = ReplaceVariableCallBack(rule.SimpleExp, oldVarName, newVarName);
				replace++;
			}
			if (rule.Conditions != null)
			{
				rule.Conditions.ForEach(cond =>
				{
					if (cond.Expression.SafeContains(oldVarName))
					{
						if (ReplaceVariableCallBack == null) cond.Expression = cond.Expression.Replace(oldVarName, newVarName);
						else cond.Expression = ReplaceVariableCallBack(cond.Expression, oldVarName, newVarName);
						replace++;
					}
				});
			}
			return replace;
		}
		#endregion

		#region EXTENSIONS FOR ModelAction CLASS
		/// <summary>
		/// With a model the action link carries the model link after a pipe, e.g.
		/// "ACT:a1b2c3d4|MDL:9f8e7d6c".
		/// </summary>
		public static string LinkID(this ModelAction action, ModelInfo model = null)
		{
			return "ACT:" + action.ID + (model!=null ? "|" + model.LinkID() : "");
		}

		public static List<ModelAction> OrderedActions(this ModelInfo model)
		{
			return model.ModelActions.OrderBy(mdl => mdl.Position).ToList();
		}

		public static ModelAction Clone(this ModelAction modelAction)
		{
			var cloned_json = JsonConvert.SerializeObject(modelAction);
			return (ModelAction)JsonConvert.DeserializeObject(cloned_json, modelAction.GetType());
		}

		/// <summary>
		/// Combines the action type name and its Position with a slash, so two actions of one type
		/// differ only by position.
		/// </summary>
		public static string RuleActionId(this ModelAction mdlAction)
		{
			return mdlAction.Type.ToString() + "/" + mdlAction.Position.ToString();
		}

		/// <summary>
		/// A user entity differing from the reference entity shows both as "User(Ref)"; otherwise
		/// whichever is set is returned, or an empty string.
		/// </summary>
		public static string RefEntityUI(this ModelAction mdlAction)
		{
			if (!string.IsNullOrEmpty(mdlAction.UserEntity))
			{
				if (!string.IsNullOrEmpty(mdlAction.RefEntity) && mdlAction.UserEntity != mdlAction.RefEntity)
					return mdlAction.UserEntity + "(" + mdlAction.RefEntity + ")";
				return mdlAction.UserEntity ?? "";
			}
			else
			{
				return mdlAction.RefEntity ?? "";
			}
		}

		/// <summary>
		/// Positions 2, 7 and 4 give 8; no actions give 0.
		/// </summary>
		public static int GetLastModelActionPosition(this ModelInfo model)
		{
			if (model.ModelActions == null || model.ModelActions.Count() == 0) return 0;
			return model.ModelActions.Max(i => i.Position) + 1;
		}
		#endregion
		/// <summary>
		/// An empty or null list gives an empty string, which DeserializeStructureFields turns back
		/// into an empty list.
		/// </summary>
		public static string SerializeStructureFields(List<FieldType> structFields)
		{
			if (structFields == null || structFields.Count == 0) return string.Empty;
			return JsonConvert.SerializeObject(structFields, Formatting.None);
		}

		public static List<FieldType> DeserializeStructureFields(this string structFields)
		{
			if (String.IsNullOrEmpty(structFields)) return new List<FieldType>();
			return JsonConvert.DeserializeObject<List<FieldType>>(structFields);
		}

		/// <summary>
		/// Builds one FieldType per non-suppressed input in Position order; Description is the
		/// label followed by the field description when one exists, otherwise just the label.
		/// </summary>
		public static List<FieldType> InputFieldTypes(this DataModel dataModel)
		{
			return dataModel.InputsOrdered().Select(f => new FieldType
			{
				Name = f.Name,
				DataType = f.DataType,
				Label = f.Label,
				Description = string.IsNullOrEmpty(f.Description) ? f.Label : f.Label + " " + f.Description,
				Expression = "",
				Position = f.Position,
				Required = f.Required
			}).ToList();
		}

		/// <summary>
		/// The first eight characters of a new GUID string, for example "3f2a9c1b"; uniqueness is
		/// not checked here.
		/// </summary>
		public static string CreateUniqueShortID()
		{
			return System.Guid.NewGuid().ToString().Substring(0, 8);
		}

		/// <summary>
		/// Returns absPath relative to relToPath after trimming trailing separators: "C:\A\B\C"
		/// against "C:\A" gives "B\C", and equal paths give an empty string.
		/// </summary>
		public static string CalculateRelativePath(string absPath, string relToPath)
		{
			if (string.IsNullOrEmpty(absPath)) return string.Empty;
			if (string.IsNullOrEmpty(relToPath)) return string.Empty;
			var p1 = absPath.TrimEnd(Path.DirectorySeparatorChar);
			var p2 = relToPath.TrimEnd(Path.DirectorySeparatorChar);
			if (string.CompareOrdinal(p1, p2) == 0) return string.Empty;
			// The separator is appended before the prefix test so that "C:\AB" is not taken as
			// lying inside "C:\A".
			if (p1.StartsWith(p2 + Path.DirectorySeparatorChar))
			{
				return p1.Substring(p2.Length + 1);
			}
			else
			{
				var absRelPath = PathUtil.GetRelativePath(p1, p2);
				return absRelPath.TrimEnd(Path.DirectorySeparatorChar);
			}
		}
	}
}
