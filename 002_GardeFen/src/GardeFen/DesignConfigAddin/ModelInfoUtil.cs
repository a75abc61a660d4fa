/*
 * Builds ModelInfo records from Solid Edge occurrences, sub-occurrences, assembly documents, plain
 * file data and draft files, and refreshes the records held in a DataModel against the live
 * assembly. Each factory gives the record a new short ID from DataModelExt.CreateUniqueShortID and
 * sets Refkey, Name and File. It then derives the model type either from occurrence flags through
 * CreateModelType or from the file extension. UpdateDataModelInfo resolves model and draft files
 * first and stops when any is missing or sick. After that it upgrades actions and re-reads name,
 * file, type and document number, revision and project from each model's occurrence.
 * UpdateModelInfo does the same per-model refresh alone, and GetIconKeyFromModelType turns a type
 * into an icon key.
 */
using SolidEdge.Assembly.Interop;
using System;
using System.Linq;
using System.Collections.Generic;
using System.IO;
using GardeFen.BaseAddin;

namespace GardeFen.DesignConfigAddin
{
    internal class ModelInfoUtil
    {
        /// <summary>
        /// Dispatches on the runtime kind of a COM object. An Occurrence goes to the overload with
        /// a null sub-occurrence. A SubOccurrence is converted to its Occurrence through
        /// ThisAsOccurrence and passed along with itself. Anything else yields null.
        /// </summary>
        public static ModelInfo CreateModelInfoFromOccurrence(object genericocc)
        {
            if (SolidEdgeUtil.IsOccurrence(genericocc))
            {
                return ModelInfoUtil.CreateModelInfoFromOccurrence((Occurrence)genericocc, null);
            }
            else if (SolidEdgeUtil.IsSubOccurrence(genericocc))
            {
                return ModelInfoUtil.CreateModelInfoFromOccurrence(SolidEdgeUtil.ThisAsOccurrence(genericocc), (SubOccurrence)genericocc);
            }
            return null;
        }

        /// <summary>
        /// The Refkey is built from both the occurrence and the sub-occurrence. With a
        /// sub-occurrence, the type comes from the sub-occurrence's data and the document number,
        /// revision and project from the occurrence. Without one, only the type is read from the
        /// occurrence and the Doc fields keep their ModelInfo defaults.
        /// </summary>
        public static ModelInfo CreateModelInfoFromOccurrence(Occurrence occ, SubOccurrence subocc)
        {
            if (occ == null) return null;

            ModelInfo mi = new ModelInfo
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Refkey = SolidEdgeUtil.GetBase64RefKeyFromOccurrence(occ, subocc),
                Name = occ.Name,
                File = occ.OccurrenceFileName,
            };
            if (subocc != null)
            {
                SolidEdgeUtil.OccData occData = SolidEdgeUtil.GetOccurrenceData(subocc);
                mi.Type = ModelInfoUtil.CreateModelType(occData.isAsm, occData.isAlt, occData.isPat, occData.isFam, occData.isInt, occData.isCpy);
                SolidEdgeUtil.GetDocNumRevPrjFromSEDocRef(occ, ref mi.DocNum, ref mi.DocRev, ref mi.DocPrj);
                return mi;
            }
            else if (occ != null)
            {
                SolidEdgeUtil.OccData occData = SolidEdgeUtil.GetOccurrenceData(occ);
                mi.Type = ModelInfoUtil.CreateModelType(occData.isAsm, occData.isAlt, occData.isPat, occData.isFam, occData.isInt, occData.isCpy);
                return mi;
            }
            return null;
        }

        /// <summary>
        /// The caller supplies the reference key instead of it being computed from the occurrence.
        /// </summary>
        public static ModelInfo CreateModelInfoFromOccurrence(string occKey, Occurrence occ)
        {
            // Missing File must not become an Occurrence
            if (occKey == "$MISSINGFILEKEY$") return null;

            if (occ == null) return null;

            ModelInfo mi = new ModelInfo
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Refkey = occKey,
                Name = occ.Name,
                File = occ.OccurrenceFileName,
            };

            // Unlike the occurrence-only path of the overload above, this one always fills the Doc
            // fields.
            SolidEdgeUtil.GetDocNumRevPrjFromSEDocRef(occ, ref mi.DocNum, ref mi.DocRev, ref mi.DocPrj);

            SolidEdgeUtil.OccData occData = SolidEdgeUtil.GetOccurrenceData(occ);
            mi.Type = ModelInfoUtil.CreateModelType(occData.isAsm, occData.isAlt, occData.isPat, occData.isFam, occData.isInt, occData.isCpy);

            return mi;
        }

        /// <summary>
        /// Needs no Solid Edge objects; the type comes only from the file extension.
        /// </summary>
        public static ModelInfo CreateModelInfoFromData(string file, string name, string key)
        {
            ModelInfo mi = new ModelInfo
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Refkey = key,
                Name = name,
                File = file,

            };

            // The extension is lowered, so "Base.DFT" becomes a drawing and "Frame.ASM" an
            // assembly. Any other extension, including none, falls through to part.
            switch (Path.GetExtension(file).ToLowerInvariant())
            {
                case ".dft":
                    mi.Type = ModelInfo.EModelType.drawing;
                    break;
                case ".asm":
                    mi.Type = ModelInfo.EModelType.assembly;
                    break;
                default:
                    mi.Type = ModelInfo.EModelType.part;
                    break;
            }

            return mi;
        }

        /// <summary>
        /// Both names pass through StripFamilyName, so a family member is recorded under its
        /// stripped name. The type is fixed to assembly and the Doc fields are not read.
        /// </summary>
        public static ModelInfo CreateModelInfoFromAssembly(string occKey, AssemblyDocument asm)
        {
            if (asm == null) return null;

            string fullName = PathUtil.StripFamilyName(asm.FullName);        // Full name reference to assm.asm (could be family or part of family)

            string name = asm.Name;
            string asmName = PathUtil.StripFamilyName(name);             // Asm name (path stripped)

            ModelInfo mi = new ModelInfo
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Refkey = occKey,
                Name = asmName,
                File = fullName,
                Type = ModelInfo.EModelType.assembly,
            };

            return mi;
        }

        /// <summary>
        /// The draft inherits the solid model's Refkey and Position, so it stays linked to that
        /// model.
        /// </summary>
        public static ModelInfo CreateDraftModelInfoFromFile(string basePath, ModelInfo solidModel, string dftFile)
        {
            string resolvedDraftPath = String.Empty;
            string solidModelPath = string.Empty;
            // With no solid model, only basePath is used to resolve the draft, the Refkey stays
            // null and the Position is 0.
            if (solidModel != null)
            {
                solidModelPath = Path.GetDirectoryName(solidModel.File);
            }
            // Resolve dft file path for the solidmodel or assembly path
            PathUtil.FileResolve(basePath, solidModelPath, dftFile, out resolvedDraftPath);

            ModelInfo mi = new ModelInfo
            {
                ID = DataModelExt.CreateUniqueShortID(),
                Refkey = solidModel?.Refkey,
                Position = solidModel?.Position ?? 0,
                Name = dftFile,
                File = resolvedDraftPath,
                Type = ModelInfo.EModelType.drawing,
            };

            // Document data is read from resolvedDraftPath.
            SolidEdgeUtil.GetDocNumRevPrjFromSEFile(resolvedDraftPath, ref mi.DocNum, ref mi.DocRev, ref mi.DocPrj);

            // Done last, after File holds the resolved path.
            mi.UpdateRelativePath(basePath);

            return mi;
        }

        /// <summary>
        /// Later checks overwrite earlier ones. For isAsm, isAlt and isFam all true, the result is
        /// assembly_alt and then assembly_fam. isCpy is only considered for parts. With no flags
        /// the result is part, not unknown.
        /// </summary>
        public static ModelInfo.EModelType CreateModelType(bool isAsm, bool isAlt, bool isPat, bool isFam, bool isInt, bool isCpy)
        {
            ModelInfo.EModelType mType = ModelInfo.EModelType.unknown;
            if (isAsm)
            {
                mType = ModelInfo.EModelType.assembly;
                if (isAlt) mType = ModelInfo.EModelType.assembly_alt;
                if (isFam) mType = ModelInfo.EModelType.assembly_fam;
                if (isInt) mType = ModelInfo.EModelType.assembly_int;
            }
            else
            {
                mType = ModelInfo.EModelType.part;
                if (isAlt) mType = ModelInfo.EModelType.part_alt;
                if (isFam) mType = ModelInfo.EModelType.part_fam;
                if (isInt) mType = ModelInfo.EModelType.part_int;
                if (isCpy) mType = ModelInfo.EModelType.part_cpy;
            }
            // A pattern item wins over every other flag, so isAsm with isPat gives pattern_item.
            if (isPat)
            {
                mType = ModelInfo.EModelType.pattern_item;
            }
            return mType;
        }

        /// <summary>
        /// Both unknown and any value not listed map to "CHECK".
        /// </summary>
        public static string GetIconKeyFromModelType(ModelInfo.EModelType mType)
        {
            switch (mType)
            {
                case ModelInfo.EModelType.unknown: return "CHECK";
                case ModelInfo.EModelType.assembly: return "ASM";
                case ModelInfo.EModelType.assembly_alt: return "ASMALT";
                case ModelInfo.EModelType.assembly_fam: return "ASMFAM";
                case ModelInfo.EModelType.part: return "PART";
                case ModelInfo.EModelType.part_alt: return "PARTALT";
                case ModelInfo.EModelType.part_fam: return "PARTFAM";
                case ModelInfo.EModelType.pattern_item: return "PATITEM";
                case ModelInfo.EModelType.assembly_int: return "ASMINT";
                case ModelInfo.EModelType.part_int: return "PARTINT";
                case ModelInfo.EModelType.part_cpy: return "COPYPART";
                case ModelInfo.EModelType.drawing: return "DRAFT";
                default:
                    return "CHECK";
            }
        }

        /// <summary>
        /// Returns false with a message when any model or draft is missing or sick after
        /// resolution. Returns false with an empty message when an exception escapes, which is
        /// logged. Returns true even when some occurrences failed to load; their names then go into
        /// ErrorMsg as a warning.
        /// </summary>
        public static bool UpdateDataModelInfo(MyEdgeBarControl main, DataModel dataModel, out string ErrorMsg, out bool ActionsUpgraded)
        {
            ErrorMsg = "";
            ActionsUpgraded = false;

            SolidEdgeAddIn.LogDebug("UpdateDataModelInfo() START.", 2);

            try
            {
                // Update File & Relative Path
                dataModel.Models.Values.ToList().ForEach(mdl => mdl.CheckAndResolveFile(main.AsmPath));

                bool AtLeastASickModel = dataModel.Models.Values.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
                if (AtLeastASickModel)
                {
                    ErrorMsg = "This assembly has one or more failing or missing models referenced in DesignConfigurator rules, please inspect.";
                    return false;
                }

                // Update Draft File & Relative Path
                dataModel.DraftModels.ToList().ForEach(mdl => mdl.CheckAndResolveFile(main.AsmPath));
                
                bool AtLeastASickDraftModel = dataModel.DraftModels.ToList().Any(mdl => mdl.IsFileMissing || mdl.IsSick);
                if (AtLeastASickDraftModel)
                {
                    ErrorMsg = "This assembly has one or more failing or missing drafts referenced in DesignConfigurator rules, please inspect.";
                    return false;
                }

                // Update Actions by adding properties that did not exist in older DS releases.
                bool AtLeastAnActionHasBeenUpgraded = false;
                // ForEach visits every action of every model, so all of them are upgraded. An Any
                // call would stop at the first action that returns true.
                dataModel.AllModels().SelectMany(mdl => mdl.ModelActions).ToList().ForEach(act =>
                {
                    if (ActionInfoUtil.UpgradeAction(main.Actions, act)) AtLeastAnActionHasBeenUpgraded = true;
                });
                ActionsUpgraded = AtLeastAnActionHasBeenUpgraded;

                List<string> missingModels = new List<string>();
                foreach (var model in dataModel.Models.Values)
                {
                    ModelOccurrence modelocc = null;

                    // Access errors only mark the model sick, while other errors also record its
                    // name for the warning. In both cases modelocc stays null, so the model is
                    // marked sick and skipped.
                    try
                    {
                        modelocc = model.GetModelOccurrence(main.KeyContext);
                    }
                    catch (UnauthorizedAccessException)
                    {
                        model.IsSick = true;
                    }
                    catch (Exception)
                    {
                        // If exception occurs while getting occurrence, add to tooltip warning
                        missingModels.Add(model.Name);
                    }

                    if (modelocc == null)
                    {
                        model.IsSick = true;
                        continue;
                    }

                    OccurrenceInfo info = new OccurrenceInfo(modelocc);

                    model.SetModelName(info.Name);
                    model.SetModelFile(info.FileName);
                    model.SetModelType(info.ModelType);
                    model.UpdateRelativePath(main.AsmPath);
                    SolidEdgeUtil.GetDocNumRevPrjFromSEDocRef(modelocc.DocRef(), ref model.DocNum, ref model.DocRev, ref model.DocPrj);
                    // A suppressed occurrence still has its data refreshed but is flagged sick.
                    if (modelocc.isSuppressed) model.IsSick = true;
                }
                // For failed models "A" and "B" the message ends in "A, B". With none, ErrorMsg
                // stays empty.
                if (missingModels.Count > 0)
                {
                    ErrorMsg = string.Concat("This assembly contains rules for missing models: ", string.Join(", ", missingModels.ToArray()));
                }
                return true;
            }
            catch (Exception ex)
            {
                SolidEdgeAddIn.LogDebug(ex);
            }
            finally
            {
                SolidEdgeAddIn.LogDebug("UpdateDataModelInfo() END.", 2);
            }

            return false;
        }

        public static void UpdateAllModelInfo(MyEdgeBarControl main, DataModel dataModel)
        {
            // Skips the file resolution, the sick checks and the action upgrades done by
            // UpdateDataModelInfo.
            dataModel.Models.Values.ToList().ForEach(model => ModelInfoUtil.UpdateModelInfo(main, model));
        }

        /// <summary>
        /// A null occurrence marks the model sick. When OccurrenceInfo reports the occurrence as
        /// sick, the model is left as it is and IsSick is not set. Exceptions are logged and
        /// swallowed, so setters that already ran keep their values.
        /// </summary>
        public static void UpdateModelInfo(MyEdgeBarControl main, ModelInfo model)
        {
            try
            {
                ModelOccurrence modelocc = model.GetModelOccurrence(main.KeyContext);

                if (modelocc == null)
                {
                    model.IsSick = true;
                    return;
                }

                OccurrenceInfo info = new OccurrenceInfo(modelocc);

                // don't change any occurrence info for sick occurrences
                if (info.IsSick) return;

                model.SetModelName(info.Name);
                model.SetModelFile(info.FileName);
                model.SetModelType(info.ModelType);
                model.UpdateRelativePath(main.AsmPath);
                SolidEdgeUtil.GetDocNumRevPrjFromSEDocRef(modelocc.DocRef(), ref model.DocNum, ref model.DocRev, ref model.DocPrj);
            }
            catch (Exception ex)
            {
                SolidEdgeAddIn.LogDebug(ex);
            }
        }

        /// <summary>
        /// Gives one entry per draft model in DataModel order, and duplicate short names are kept.
        /// </summary>
        internal static List<string> GetAllDraftModelFiles(DataModel dataModel)
        {
            return dataModel.DraftModels.Select(mdl => mdl.ShortFileName()).ToList();
        }
    }
}
