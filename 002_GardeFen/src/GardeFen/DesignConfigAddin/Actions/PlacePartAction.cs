/*
 * Defines a rule action that places a part into an assembly model, covering its editor grid
 * behaviour, validation and run-time execution. Its parameters are stored on the ModelAction and
 * read through the string keys declared here. GetPlacePartMode picks the mode, and CheckAction,
 * ExpressionAspectGetter, PreviewActionParams and ExecuteAction all branch on it the same way. At
 * run time the part source is resolved, a placement matrix is built and converted to database
 * units, optional settings and tags are gathered into PlacePartOptions, and
 * SolidEdgeActions.PlacePart is called. The key of the placed model is written to the run context,
 * and the next execution passes it back through the placement options.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using GardeFen.DesignConfigAddin.Actions.Interfaces;
using GardeFen.DesignConfigAddin.Attributes;
using GardeFen.DesignConfigAddin.Controls;
using GardeFen.DesignConfigAddin.Engine;
using GardeFen.DesignConfigAddin.Forms;
using GardeFen.Managers;
using static GardeFen.DesignConfigAddin.ActionInfoUtil;

namespace GardeFen.DesignConfigAddin.Actions
{
	public partial class PlacePartAction : BaseAction, IRuleAction
	{
		public PlacePartAction(MyEdgeBarControl main) : base(main)
		{
		}

		ModelAction.EActionType IRuleAction.ActionEnumType => ModelAction.EActionType.placepart;
		public ModelAction.EActionCat ActionCategory => ModelAction.EActionCat.CatModeling;
		public string ActionVersion => "1";
		public string ShortName => LanguageManager.LNG("action_placepart", "PLACEPART");
		public string MenuName => LanguageManager.LNG("action_placepart_name", "Place Part");

		public string IconKey => "PLACE-PART";
		public string HelpID => "2050";

		public bool HasCustomExprEditor => true;
		public bool CanBeDeferred => true;
		public bool CanBeConditioned => true;

		/// <summary>
		/// Matrix takes the whole placement from the action's Expression, a matrix whose row 3
		/// holds the translation. Position builds the placement from six separate origin and angle
		/// parameter expressions.
		/// </summary>
		public enum EPlacePartMode
		{
			[LanguageKey("K_Enum_PlacePartMatrix")]
			Matrix,
			[LanguageKey("K_Enum_PlacePartPosition")]
			Position
		}

		/// <summary>
		/// Parameter keys used with GetParamValue to read each stored expression or setting from
		/// the action. The origin and angle entries are expressions evaluated to numbers in user
		/// units.
		/// </summary>
		public static readonly string Param_OrigX = "OrigX";
		public static readonly string Param_OrigY = "OrigY";
		public static readonly string Param_OrigZ = "OrigZ";

		public static readonly string Param_AngX = "AngX";
		public static readonly string Param_AngY = "AngY";
		public static readonly string Param_AngZ = "AngZ";

		/// <summary>
		/// Names the coordinate system to place from. ExpressionAspectGetter shows a plain position
		/// summary only when this is empty and the origin part is BASE_ASM.
		/// </summary>
		public static readonly string Param_OrigCSys = "OrigCSys";

		public static readonly string Param_MateCSys = "MateCsys";

		public static readonly string Param_ModelExp = "ModelExp";

		/// <summary>
		/// Chooses the origin part and holds BASE_ASM, LAST_PLACED, BY_EXP or a literal name. With
		/// BY_EXP the part comes from evaluating OrigPartExp.
		/// </summary>
		public static readonly string Param_OrigPartRef = "OrigPartRef";

		public static readonly string Param_OrigPartExp = "OrigPartExp";

		/// <summary>
		/// Optional expression for the unique name given to the placed model; it is skipped when
		/// empty.
		/// </summary>
		public static readonly string Param_ModelNameExp = "ModelNameExp";

		/// <summary>
		/// Extra tag strings looked up with ActionInfoUtil.HasExtraTag. Each one present turns on
		/// one flag in PlacePartOptions during ExecuteAction.
		/// </summary>
		public static readonly string Tag_CSYSMATE = "(CSYSMATE)";
		public static readonly string Tag_REPOSITION = "(REPOSITION)";
		public static readonly string Tag_ROLLBACKONFAIL = "(ROLLBACKONFAIL)";
		public static readonly string Tag_ADJUSTABLE = "(ADJUSTABLE)";



		public PlacePartAction.EPlacePartMode GetPlacePartMode(ModelAction mdlAction)
		{
			// An action with no expression defaults to Position and one with an expression to
			// Matrix; a mode stored on the action overrides this default.
			PlacePartAction.EPlacePartMode defval = string.IsNullOrEmpty(mdlAction.Expression) ? PlacePartAction.EPlacePartMode.Position : PlacePartAction.EPlacePartMode.Matrix;
			return GetMode(mdlAction, defval);
		}
		/// <summary>
		/// Stores an explicit mode on the action. From then on GetPlacePartMode returns it instead
		/// of the default taken from the expression.
		/// </summary>
		public void SetPlacePartMode(ModelAction mdlAction, PlacePartAction.EPlacePartMode mode)
		{
			SetMode(mdlAction, mode);
		}
		/// <summary>
		/// When no expression text is passed in, the summary from ExpressionAspectGetter fills the
		/// arrow side of the short description.
		/// </summary>
		public string ShortDescription(ModelAction action, string refEntityOverride, string exprOverride)
		{
			if (string.IsNullOrEmpty(exprOverride))
			{
				exprOverride = ExpressionAspectGetter(action);
			}
			return MakeShortDescription(ShortName + " [{0}] <-- {1}", action, refEntityOverride, exprOverride);
		}
		/// <summary>
		/// The tier is zero-based, so tier 0 is unlicensed and tier 1 or above is licensed.
		/// </summary>
		public bool IsActionLicensed(int tierLevel0Based)
		{
			bool result = tierLevel0Based >= 1;
			return result;
		}
		/// <summary>
		/// Licensing is checked first, and internal components and drawing models are rejected. The
		/// action is enabled only for assembly models, because parts are placed into an assembly.
		/// </summary>
		public bool IsActionEnabled(ModelInfo model, int tierLevel0Based)
		{
			if (!this.IsActionLicensed(tierLevel0Based))
			{
				return false;
			}
			if (model.IsInternalComponent())
			{
				return false;
			}
			if (model.IsDrawingModel())
			{
				return false;
			}
			return model.IsAssemblyModel();
		}
		/// <summary>
		/// Seeds new actions with a matrix expression. Since the expression is no longer empty,
		/// GetPlacePartMode defaults them to Matrix mode unless a mode is stored.
		/// </summary>
		public bool BeforeNewRuleAction(ModelAction mdlAction)
		{
			mdlAction.Expression = "PosMatrix(Vectorize(x,y,z),AngX,AngY,AngZ)";
			return true;
		}
		/// <summary>
		/// The four tags are always offered together and use the same license test as
		/// IsActionLicensed.
		/// </summary>
		public List<ActionInfoUtil.TagDescriptor> GetActionExtraTags(ModelInfo model, ModelAction action, int tierLevel0Based)
		{
			List<ActionInfoUtil.TagDescriptor> tags = new List<ActionInfoUtil.TagDescriptor>();

			bool hasLicense = tierLevel0Based >= 1;

			tags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_REPOSITION, LanguageManager.LNG("tag_placepart_reposition", "Model must already exist and need only to be repositioned"), hasLicense));
			tags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_CSYSMATE, LanguageManager.LNG("tag_placepart_csysmate", "Apply coordinate system constrain"), hasLicense));
			tags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_ROLLBACKONFAIL, LanguageManager.LNG("tag_placepart_rollbackonfail", "Rollback added part on mate failure"), hasLicense));
			tags.Add(ActionInfoUtil.TagDescriptor.Create(Tag_ADJUSTABLE, LanguageManager.LNG("tag_placepart_adjustable", "Add as adjustable part"), hasLicense));
			return tags;
		}
		/// <summary>
		/// A non-blank UserEntity takes priority over RefEntity. Whitespace-only values count as
		/// missing and show the placeholder text.
		/// </summary>
		public string RefEntityAspectGetter(ModelAction action)
		{
			string result = !string.IsNullOrWhiteSpace(action.UserEntity) ? action.UserEntity : action.RefEntity;
			if (string.IsNullOrWhiteSpace(result))
			{
				return CommonStrings.Missing_Model_PlaceHolder;
			}
			return result;
		}
		public Control RefEntityCreateControl(ModelInfo model, ModelAction action, string entityText)
		{
			Control control = new TextBoxWithButton
			{
				Text = entityText,
				ButtonImage = this.Main.ImageList.Images[this.IconKey]
			};
			return control;
		}
		/// <summary>
		/// Opens the model picker anchored to the grid control. The boolean flags are passed
		/// straight through to SelectModel.
		/// </summary>
		public bool RefEntityButtonClickEvent(Control control, ModelInfo model)
		{
			return Main.Actions.SelectModel(control, Main, model, false, true, true, true);
		}
		/// <summary>
		/// The reference text needs no post-processing, so every edit is accepted unchanged.
		/// </summary>
		public bool RefEntityAfterCellEdit(Control control, ModelAction action, ref string entityText)
		{
			return true;
		}
		public bool ExpressionCanBeEmpty(ModelAction action)
		{
			return false;
		}
		/// <summary>
		/// Builds the one-line summary shown in the grid. For example, in Position mode with
		/// OrigPartRef "LAST_PLACED", OrigCSys "CS1" and MateCSys "M1" it yields "CSys:
		/// LAST_PLACED/CS1--&gt;M1".
		/// </summary>
		public string ExpressionAspectGetter(ModelAction action)
		{
			string dynamicRefName = GetParamValue(action, Param_ModelExp);
			string name = "";
			// The dynamic model expression is shown in brackets only when the reference is BY_EXP;
			// otherwise any stored value is ignored.
			if (!string.IsNullOrEmpty(dynamicRefName) && action.RefEntity == "BY_EXP")
			{
				name = name + "[" + dynamicRefName + "] ";
			}
			PlacePartAction.EPlacePartMode mode = GetPlacePartMode(action);


			switch (mode)
			{
				case EPlacePartMode.Position:
					{
						string origPartRef = GetParamValue(action, Param_OrigPartRef);
						string origCSys = GetParamValue(action, Param_OrigCSys);
						string mateCSys = GetParamValue(action, Param_MateCSys);

						// A plain position summary is used only for a base-assembly origin with no
						// coordinate system. For example, x "10", y "" and z "5" give "Pos: 10  5
						// ...", and the Replace turns that into "Pos: 10 5 ...".
						if (origPartRef == "BASE_ASM" && string.IsNullOrEmpty(origCSys))
						{
							string x = GetParamValue(action, Param_OrigX);
							string y = GetParamValue(action, Param_OrigY);
							string z = GetParamValue(action, Param_OrigZ);
							name += ("Pos: " + x + " " + y + " " + z + " ...").Replace("  ", " ");
						}
						else
						{
							name += "CSys: ";

							// A non-empty origin part prefixes the coordinate system, as in
							// "LAST_PLACED/CS1". When the origin part is empty, only the
							// coordinate system name is shown.
							if (!string.IsNullOrEmpty(origPartRef))
							{
								origCSys = origPartRef + "/" + origCSys;
							}
							name += origCSys;
						}
						if (!string.IsNullOrEmpty(mateCSys)) name = name + "-->" + mateCSys;

						break;
					}
				case EPlacePartMode.Matrix:
					{
						name = name + "MX: " + action.Expression;
						break;
					}
			}
			return name;
		}
		/// <summary>
		/// The cell shows the computed summary instead of the raw expression and is read-only. All
		/// editing goes through the dialog opened by ExpressionButtonClickEvent.
		/// </summary>
		public Control ExpressionCreateControl(ModelInfo model, ModelAction action, string exprText)
		{
			Control control = new TextBoxWithButton
			{
				Text = this.ExpressionAspectGetter(action),
				ButtonImage = this.Main.ImageList.Images[this.IconKey],
				ReadOnly = true
			};
			return control;
		}
		/// <summary>
		/// Opens the parameter dialog; only an OK result tells the caller that the action changed.
		/// </summary>
		public bool ExpressionButtonClickEvent(Control control, ModelInfo model, ModelAction action)
		{
			DialogResult dr = FormPlacePart.EditPlacePartParameters(control, this.Main.Settings.UserSettings, this.Main, model, action, this);
			return dr == DialogResult.OK;
		}
		/// <summary>
		/// Inline text edits are always refused, which matches the read-only control.
		/// </summary>
		public bool ExpressionAfterCellEdit(Control control, ModelAction action, ref string exprNewText)
		{
			return false;
		}
		/// <summary>
		/// Outside debug the tooltip is the raw expression. In debug it lists values evaluated by
		/// PreviewActionParams.
		/// </summary>
		public string ExpressionTooltip(ModelAction action, bool debug)
		{
			if (!debug) return action.Expression;
			else return MakeParamsTooltip(action, PreviewActionParams(action));
		}

		/// <summary>
		/// Evaluates the action's expressions to preview values for the debug tooltip. Each group
		/// sits in its own try block, so an exception in one group drops only that group's entries
		/// and the later groups are still added. Evaluation error messages are not checked here.
		/// </summary>
		private Dictionary<string, string> PreviewActionParams(ModelAction action)
		{
			Dictionary<string, string> TTmap = new Dictionary<string, string>();
			string errmsg = null;
			string partFile;
			string c;

			try
			{
				partFile = action.RefEntity;

				// For BY_EXP the part file shown is the evaluated ModelExp instead of the literal
				// reference.
				if(action.RefEntity == "BY_EXP")
				{
					c = GetParamValue(action, Param_ModelExp);
					partFile = Main.Compiler.Runtime.EvalAsString(c, false, out errmsg);
				}

				TTmap.Add("PartFile", partFile);
			}
			catch { }

			try
			{
				c = GetParamValue(action, Param_ModelNameExp);
				string uniqueName = Main.Compiler.Runtime.EvalAsString(c, false, out errmsg);
				TTmap.Add("UniqueName", uniqueName);
			}
			catch { }

			try
			{
				PlacePartAction.EPlacePartMode mode = this.GetPlacePartMode(action);
				switch (mode)
				{

					case EPlacePartMode.Position:
						string origX = GetParamValue(action, Param_OrigX);
						string origY = GetParamValue(action, Param_OrigY);
						string origZ = GetParamValue(action, Param_OrigZ);
						string angX = GetParamValue(action, Param_AngX);
						string angY = GetParamValue(action, Param_AngY);
						string angZ = GetParamValue(action, Param_AngZ);

						// Values are shown as evaluated, in user units; unlike ExecuteAction, no
						// conversion to database units is done here.
						double ox = Main.Compiler.Runtime.EvalAsDouble(origX, out errmsg);
						double oy = Main.Compiler.Runtime.EvalAsDouble(origY, out errmsg);
						double oz = Main.Compiler.Runtime.EvalAsDouble(origZ, out errmsg);
						double ax = Main.Compiler.Runtime.EvalAsDouble(angX, out errmsg);
						double ay = Main.Compiler.Runtime.EvalAsDouble(angY, out errmsg);
						double az = Main.Compiler.Runtime.EvalAsDouble(angZ, out errmsg);

						TTmap.Add("Position", string.Format("X={0} Y={1} Z={2}", ox, oy, oz));
						TTmap.Add("Angles", string.Format("AX={0} AY={1} AZ={2}", ax, ay, az));
						break;
					case EPlacePartMode.Matrix:
						// Only the first eight entries, rows 0 and 1 with columns 0 to 3, are
						// shown. A matrix smaller than that throws, and the Matrix entry is then
						// left out.
						double[][] m = Main.Compiler.Runtime.EvalAsMatrix(action.Expression, ref errmsg);
						TTmap.Add("Matrix", string.Format("[{0} {1} {2} {3} {4} {5} {6} {7} ... ]", m[0][0], m[0][1], m[0][2], m[0][3], m[1][0], m[1][1], m[1][2], m[1][3]));
						break;
				}
			}
			catch { }

			try
			{
				string origPartRef = GetParamValue(action, Param_OrigPartRef);

				if (origPartRef == "BY_EXP")
				{
					string origPartExp = GetParamValue(action, Param_OrigPartExp);
					origPartRef = Main.Compiler.Runtime.EvalAsString(origPartExp, false, out errmsg);
				}

				TTmap.Add("OrigPartRef", origPartRef ?? "");
			}
			catch { }


			try
			{
				string origCSys = GetParamValue(action, Param_OrigCSys);
				string mateCSys = GetParamValue(action, Param_MateCSys);

				string origCSysV = Main.Compiler.Runtime.EvalAsString(origCSys, false, out errmsg);
				string mateCSysV = Main.Compiler.Runtime.EvalAsString(mateCSys, false, out errmsg);

				TTmap.Add("OrigCSys", origCSysV ?? "");
				TTmap.Add("MateCSys", mateCSysV ?? "");
			}
			catch { }

			return TTmap;
		}

		/// <summary>
		/// Validates the stored expressions in a fixed order and returns the first failure,
		/// prefixed with the name of the parameter that caused it. The final Ok result is returned
		/// only when every check passes.
		/// </summary>
		public CompilerResult CheckAction(ModelInfo model, ModelAction action)
		{
			// Only the stored reference is tested here. A BY_EXP reference is checked further
			// through ModelExp below.
			if (string.IsNullOrEmpty(action.RefEntity))
			{
				return CompilerResult.Fail("PlacePart", "Reference part must be specified.");
			}

			CompilerResult result = CompilerResult.Ok();

			{
				PlacePartAction.EPlacePartMode mode = this.GetPlacePartMode(action);

				switch (mode)
				{
					case EPlacePartMode.Position:

						// In Position mode each of the six origin and angle expressions must check
						// as "double". Matrix mode checks only the Expression, against
						// "double[][]".
						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_OrigX), "double", false);
						if (result.Failed) return result.WithPrefix(Param_OrigX);

						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_OrigY), "double", false);
						if (result.Failed) return result.WithPrefix(Param_OrigY);

						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_OrigZ), "double", false);
						if (result.Failed) return result.WithPrefix(Param_OrigZ);

						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_AngX), "double", false);
						if (result.Failed) return result.WithPrefix(Param_AngX);

						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_AngY), "double", false);
						if (result.Failed) return result.WithPrefix(Param_AngY);

						result = Main.Compiler.CheckExpression(GetParamValue(action, Param_AngZ), "double", false);
						if (result.Failed) return result.WithPrefix(Param_AngZ);

						break;
					case EPlacePartMode.Matrix:
						result = Main.Compiler.CheckExpression(action.Expression, "double[][]", true);
						if (result.Failed) return result;
						break;
				}
			}

			if (action.RefEntity == "BY_EXP")
			{
				result = Main.Compiler.CheckExpression(GetParamValue(action, Param_ModelExp), "string", true);
				if (result.Failed) return result.WithPrefix(Param_ModelExp);
			}

			result = Main.Compiler.CheckExpression(GetParamValue(action, Param_ModelNameExp), "string", false);
			if (result.Failed) return result.WithPrefix(Param_ModelNameExp);
			{
				string dynamicName;

				string origPartRef = GetParamValue(action, Param_OrigPartRef);
				// A BY_EXP origin part must compile, and when it is non-empty its result type must
				// be string or modeltype, compared case-insensitively. Any other type fails with
				// the type name in the message.
				if (origPartRef == "BY_EXP")
				{
					dynamicName = GetParamValue(action, Param_OrigPartExp);
					result = Main.Compiler.CheckExpression(dynamicName, "", false);
					if (result.Failed) return result.WithPrefix(Param_OrigPartExp);
					if (!string.IsNullOrEmpty(dynamicName))
					{
						string type;
						result = Main.Compiler.GetResultTypeName(dynamicName, out type);
						if (result.Failed) return result.WithPrefix(Param_OrigPartExp);
						switch (type.ToLower())
						{
							case "string":
							case "modeltype":
								break;
							default:
								return CompilerResult.Fail("Expression unexpected type: " + type).WithPrefix(Param_OrigPartExp);
						}
					}
				}

				result = Main.Compiler.CheckExpression(GetParamValue(action, Param_OrigCSys), "string", false);
				if (result.Failed) return result.WithPrefix(Param_OrigCSys);

				result = Main.Compiler.CheckExpression(GetParamValue(action, Param_MateCSys), "string", false);
				if (result.Failed) return result.WithPrefix(Param_MateCSys);

				return result;
			}
		}
		/// <summary>
		/// Places the part and returns the result. The order is: resolve the source, build the
		/// matrix, evaluate the optional settings, then call SolidEdgeActions.PlacePart. Each
		/// evaluation that sets errmsg stops the run at once with a failure tagged by refLog, so
		/// later steps never see partial values.
		/// </summary>
		public CompilerResult ExecuteAction(ModelInfo model, ModelAction action, ModelRunContext runContext, LogManager log, Action<string> UpdateLog, out string outWarnings)
		{
			outWarnings = "";

			string errmsg = null;
			string lastAddedModelKey = "";

			double[][] m;

			string origPartRef, origPartExp, origCSys, mateCSys, modelNameExp;


			string partFile = action.RefEntity;
			// The reference string is classified by its form, and that class picks the placement
			// branch at the end.
			RuleUtil.E_ReferenceType otype = RuleUtil.GetReferenceTypeByRef(partFile);

			string refLogName = "PlacePart[{0}]/SOURCE={1}";
			string emptyNotAllowed = "Place of empty not allowed.";
			string unknownPlacement = "Unknown place entity type: {0}";
			string unimplementedPlacement = "Unimplemented placement type: {0}";
			string cantFindResourceFile = "Cannot find resource file: {0}";
			cantFindResourceFile = LanguageManager.LNG("runner_log_cant_find_res", cantFindResourceFile);


			CompilerResult result = CompilerResult.Ok();
			PlacePartAction.EPlacePartMode placeMode = this.GetPlacePartMode(action);
			string refLog = string.Format(refLogName, model.Name, partFile);

			// A BY_EXP reference is evaluated to the real source string and then reclassified. The
			// resolved value, not the BY_EXP marker, decides the branch, and refLog is rebuilt so
			// messages show the resolved source.
			if (otype == RuleUtil.E_ReferenceType.By_Exp)
			{
				string dynamicRefName = GetParamValue(action, Param_ModelExp);

				partFile = Main.Compiler.Runtime.EvalAsString(dynamicRefName, false, out errmsg);
				if (!string.IsNullOrEmpty(errmsg))
				{
					result = CompilerResult.Fail(refLog, errmsg);
				}

				if (result.Failed) return result;

				otype = RuleUtil.GetReferenceTypeByRef(partFile);

				refLog = string.Format(refLogName, model.Name, partFile);
			}

			if (otype == RuleUtil.E_ReferenceType.By_Empty)
				return CompilerResult.Fail(refLog, emptyNotAllowed);

			if (otype == RuleUtil.E_ReferenceType.By_Unknown)
				return CompilerResult.Fail(refLog, string.Format(unknownPlacement, partFile));



			// The identity matrix is only a starting value; both modes replace it before it is
			// used.
			m = MathUtil.EyeMatrix;

			switch (placeMode)
			{
				case EPlacePartMode.Matrix:
					{
						m = Main.Compiler.Runtime.EvalAsMatrix(action.Expression, ref errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}

						if (result.Failed) return result;

						// Row 3 holds the translation. Only its three length entries are converted
						// to database units, and the rest of the matrix is passed on as evaluated.
						double mx = UOMUtil.Value_Unit_To_Database(m[3][0], SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						double my = UOMUtil.Value_Unit_To_Database(m[3][1], SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						double mz = UOMUtil.Value_Unit_To_Database(m[3][2], SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);

						m[3][0] = mx;
						m[3][1] = my;
						m[3][2] = mz;

						break;
					}
				case EPlacePartMode.Position:
					{
						string origX = GetParamValue(action, Param_OrigX);
						string origY = GetParamValue(action, Param_OrigY);
						string origZ = GetParamValue(action, Param_OrigZ);
						string angX = GetParamValue(action, Param_AngX);
						string angY = GetParamValue(action, Param_AngY);
						string angZ = GetParamValue(action, Param_AngZ);

						double ox = Main.Compiler.Runtime.EvalAsDouble(origX, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}

						if (result.Failed) return result;

						double oy = Main.Compiler.Runtime.EvalAsDouble(origY, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						double oz = Main.Compiler.Runtime.EvalAsDouble(origZ, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						double ax = Main.Compiler.Runtime.EvalAsDouble(angX, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						double ay = Main.Compiler.Runtime.EvalAsDouble(angY, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						double az = Main.Compiler.Runtime.EvalAsDouble(angZ, out errmsg);
						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						// Angles are converted to database units before the rotation matrix is
						// built. The origin is converted as a length and written into row 3 of
						// that new matrix.
						ax = UOMUtil.Value_Unit_To_Database(ax, SolidEdgeUtil.E_UType.Angle, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						ay = UOMUtil.Value_Unit_To_Database(ay, SolidEdgeUtil.E_UType.Angle, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						az = UOMUtil.Value_Unit_To_Database(az, SolidEdgeUtil.E_UType.Angle, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);

						m = MathUtil.RotoMatrix(ax, ay, az);

						ox = UOMUtil.Value_Unit_To_Database(ox, SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						oy = UOMUtil.Value_Unit_To_Database(oy, SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);
						oz = UOMUtil.Value_Unit_To_Database(oz, SolidEdgeUtil.E_UType.Length, SolidEdgeActions.lUnitDef, SolidEdgeActions.aUnitDef);

						m[3][0] = ox;
						m[3][1] = oy;
						m[3][2] = oz;
						break;
					}

			}

			SolidEdgeActions.PlacePartOptions placeOptions = SolidEdgeActions.PlacePartOptions.Default;

			// The origin and mate coordinate system expressions are evaluated only when set. Empty
			// ones leave the defaults in PlacePartOptions.
			origCSys = GetParamValue(action, Param_OrigCSys);
			if (!string.IsNullOrEmpty(origCSys))
			{
				string origCSysV = Main.Compiler.Runtime.EvalAsString(origCSys, true, out errmsg);
				if (!string.IsNullOrEmpty(errmsg))
				{
					result = CompilerResult.Fail(refLog, errmsg);
				}
				if (result.Failed) return result;
				placeOptions.OrigCSys = origCSysV;
			}

			mateCSys = GetParamValue(action, Param_MateCSys);
			if (!string.IsNullOrEmpty(mateCSys))
			{
				string mateCSysV = Main.Compiler.Runtime.EvalAsString(mateCSys, true, out errmsg);
				if (!string.IsNullOrEmpty(errmsg))
				{
					result = CompilerResult.Fail(refLog, errmsg);
				}
				if (result.Failed) return result;
				placeOptions.MateCSys = mateCSysV;
			}

			modelNameExp = GetParamValue(action, Param_ModelNameExp);
			if (!string.IsNullOrEmpty(modelNameExp))
			{
				string uniqueName = Main.Compiler.Runtime.EvalAsString(modelNameExp, false, out errmsg);
				if (!string.IsNullOrEmpty(errmsg))
				{
					result = CompilerResult.Fail(refLog, errmsg);
				}
				if (result.Failed) return result;
				placeOptions.ModelName = uniqueName;
			}

			// BASE_ASM leaves OrigPart at its default, and LAST_PLACED and literal names are
			// passed on as written. BY_EXP evaluates a structure: a "Key" entry becomes "KEY:"
			// plus its value, otherwise the first entry's value is used, and an empty result
			// fails.
			origPartRef = GetParamValue(action, Param_OrigPartRef);

			if (!string.IsNullOrEmpty(origPartRef))
			{
				switch (origPartRef)
				{
					case "BASE_ASM":
						break;

					case "LAST_PLACED":
						placeOptions.OrigPart = origPartRef;
						break;

					case "BY_EXP":
						origPartExp = GetParamValue(action, Param_OrigPartExp);
						string origPart = string.Empty;

						Dictionary<string, string> refMap = Main.Compiler.Runtime.EvalAsStructure(origPartExp, true, ref errmsg);

						if (!string.IsNullOrEmpty(errmsg))
						{
							result = CompilerResult.Fail(refLog, errmsg);
						}
						if (result.Failed) return result;

						if (refMap != null && refMap.Count > 0)
						{
							if (refMap.ContainsKey("Key"))
							{
								origPart = "KEY:" + refMap["Key"];
							}
							else
							{
								origPart = refMap.FirstOrDefault().Value;
							}
						}

						if (string.IsNullOrEmpty(origPart))
							return CompilerResult.Fail(refLog, "Part for alternate origin ByExp is empty.");

						placeOptions.OrigPart = origPart;
						break;

					default:
						placeOptions.OrigPart = origPartRef;
						break;
				}
			}

			// The resolved part file is reported before the placement is attempted.
			UpdateLog(partFile);

			if (ActionInfoUtil.HasExtraTag(action, Tag_REPOSITION))
			{
				placeOptions.Reposition = true;
			}

			if (ActionInfoUtil.HasExtraTag(action, Tag_CSYSMATE))
			{
				placeOptions.UseCSysMate = true;
			}
			if (ActionInfoUtil.HasExtraTag(action, Tag_ROLLBACKONFAIL))
			{
				placeOptions.RollbackOnFail = true;
			}

			if (ActionInfoUtil.HasExtraTag(action, Tag_ADJUSTABLE))
			{
				placeOptions.Adjustable = true;
			}

			// The key saved by the previous execution is passed on; a null key is sent as an empty
			// string.
			placeOptions.LastPlacedModelKey = runContext.LastPlacedModelKey ?? string.Empty;

			switch (otype)
			{
				// Reaching By_Exp here means the evaluated reference itself resolved to an
				// expression reference, which cannot be placed.
				case RuleUtil.E_ReferenceType.By_Exp:
					{
						result = CompilerResult.Fail(refLog, "Cannot place by exp.");
						break;
					}

				case RuleUtil.E_ReferenceType.By_FOA:
					{
						result = CompilerResult.Fail(refLog, "Cannot place by FOA.");
						break;

					}

				case RuleUtil.E_ReferenceType.By_ALT:
					bool okPlace = SolidEdgeActions.PlacePart(Main.KeyContext, model.Refkey, partFile, m, placeOptions, out lastAddedModelKey, out errmsg);
					if (!okPlace)
					{
						result = CompilerResult.Fail(refLog, errmsg);
					}

					break;

				// The resource is written to a file named after the resource in the model's
				// folder, and that file path is placed instead of the resource name.
				case RuleUtil.E_ReferenceType.By_RES:
					FileResourceItem fr = Main.Data.FindResourceFile(partFile);

					if (fr == null) return CompilerResult.Fail(refLog, string.Format(cantFindResourceFile, partFile));

					string adhoc = System.IO.Path.Combine(model.ModelFolder(), fr.Name);
					fr.SaveAs(adhoc, true);
					okPlace = SolidEdgeActions.PlacePart(this.Main.KeyContext, model.Refkey, adhoc, m, placeOptions, out lastAddedModelKey, out errmsg);
					if (!okPlace)
					{
						result = CompilerResult.Fail(refLog, errmsg);
					}
					break;

				case RuleUtil.E_ReferenceType.By_File:
					okPlace = SolidEdgeActions.PlacePart(Main.KeyContext, model.Refkey, partFile, m, placeOptions, out lastAddedModelKey, out errmsg);
					if (!okPlace)
					{
						result = CompilerResult.Fail(refLog, errmsg);
					}
					break;

				default:
					result = CompilerResult.Fail(refLog, string.Format(unimplementedPlacement, otype.ToString()));
					break;
			}

			// A log entry is written whether placement succeeded or failed.
			log.Add(model.Name, ShortName.ToUpper(), partFile, ExpressionAspectGetter(action), false);

			// In the By_Exp, By_FOA and default branches lastAddedModelKey stays empty, so the
			// stored key is cleared for the next execution.
			runContext.LastPlacedModelKey = lastAddedModelKey;

			return result;
		}
	}
}
