/*
 * Builds a uniform node for a model tree from any of several Solid Edge or internal source
 * objects. Each source kind has its own init routine, and the object overload picks one by runtime
 * type. Reads from COM objects are wrapped one by one, so a failing read sets IsSick but leaves
 * the other fields filled. Each init creates an empty Children list for callers to fill.
 */
using System;
using System.Collections.Generic;
using SolidEdge.Assembly.Interop;
using GardeFen.VisualBasic.Utility;
namespace GardeFen.DesignConfigAddin {
    public class OccurrenceInfo {
        public OccurrenceInfo(AssemblyDocument asm) {
            _InitByAssembly(asm);
        }

        /// <summary>
        /// The top assembly has no reference key of its own, so it gets the fixed sentinel that
        /// IsMainAssembly tests for. Names and paths go through StripFamilyName before they are
        /// stored.
        /// </summary>
        private void _InitByAssembly(AssemblyDocument asm) {
            Children = new List<OccurrenceInfo>();
            Name = PathUtil.StripFamilyName(asm.DisplayName);
            FileName = PathUtil.StripFamilyName(asm.FullName);
            ModelKey = "$MAINASMKEY$";
            ModelType = ModelInfo.EModelType.assembly;
        }

        public OccurrenceInfo(Occurrence occ) {
            _InitByOccurrence(occ);
        }

        /// <summary>
        /// Each COM read is in its own try block. For example, if the reference key throws but the
        /// file name succeeds, FileName is kept, ModelKey stays null and IsSick becomes true.
        /// </summary>
        private void _InitByOccurrence(Occurrence occ) {
            Children = new List<OccurrenceInfo>();
            Name = occ.Name;

            try {
                FileName = occ.OccurrenceFileName;
            } catch (Exception) {
                IsSick = true;
            }

            try {
                ModelKey = SolidEdgeUtil.GetBase64RefKey(occ);
            } catch (Exception) {
                IsSick = true;
            }

            try {
                var data = SolidEdgeUtil.GetOccurrenceData(occ);
                ModelType = ModelInfoUtil.CreateModelType(data.isAsm, data.isAlt, data.isPat, data.isFam, data.isInt, data.isCpy);
                FileMissing = data.isFileMissing;
            } catch (Exception) {
                IsSick = true;
            }
        }

        public OccurrenceInfo(SubOccurrence subOcc) {
            _InitBySubOccurrence(subOcc);
        }

        /// <summary>
        /// Mirrors the occurrence path but also guards Name. A failed name read leaves "Unknown",
        /// so the node still has a label.
        /// </summary>
        private void _InitBySubOccurrence(SubOccurrence subOcc) {
            Children = new List<OccurrenceInfo>();

            try {
                Name = subOcc.Name;
            } catch (Exception) {
                Name = "Unknown";
                IsSick = true;
            }

            try {
                FileName = subOcc.SubOccurrenceFileName;
            } catch (Exception) {
                IsSick = true;
            }

            try {
                ModelKey = SolidEdgeUtil.GetBase64RefKey(subOcc);
            } catch (Exception) {
                IsSick = true;
            }

            try {
                var data = SolidEdgeUtil.GetOccurrenceData(subOcc);
                ModelType = ModelInfoUtil.CreateModelType(data.isAsm, data.isAlt, data.isPat, data.isFam, data.isInt, data.isCpy);
                FileMissing = data.isFileMissing;
            } catch (Exception) {
                IsSick = true;
            }
        }

        /// <summary>
        /// Tries the supported types in a fixed order: Occurrence, SubOccurrence, AssemblyDocument,
        /// ModelInfo, ModelOccurrence. A null argument or any other type throws
        /// ArgumentNullException.
        /// </summary>
        public OccurrenceInfo(object mdlObj) {
            var o = mdlObj as Occurrence;
            if (o != null) {
                _InitByOccurrence(o);
            } else {
                var s = mdlObj as SubOccurrence;
                if (s != null) {
                    _InitBySubOccurrence(s);
                } else {
                    var a = mdlObj as AssemblyDocument;
                    if (a != null) {
                        _InitByAssembly(a);
                    } else {
                        var mdl = mdlObj as ModelInfo;
                        if (mdl != null) {
                            _InitByModel(mdl);
                        } else {
                            var mo = mdlObj as ModelOccurrence;
                            if (mo != null) {
                                _InitByModelOccurrence(mo);
                            } else throw new ArgumentNullException("mdlObj", "mdlObj cannot be null");
                        }
                    }
                }
            }
        }

        public OccurrenceInfo(ModelInfo model) {
            _InitByModel(model);
        }

        public OccurrenceInfo(ModelOccurrence model) {
            _InitByModelOccurrence(model);
        }

        /// <summary>
        /// A null model only sets IsSick. Children stays null and all other members keep their
        /// defaults.
        /// </summary>
        private void _InitByModel(ModelInfo model) {
            if (model == null) {
                IsSick = true;
            } else {
                Children = new List<OccurrenceInfo>();
                Name = model.Name;
                FileName = model.File;
                ModelKey = model.Refkey;
                ModelType = model.Type;
                IsSick = model.IsSick;
                FileMissing = model.IsFileMissing;
            }
        }

        /// <summary>
        /// Name, FileName and ModelType are first taken from the document name. The delegate inits
        /// below then overwrite them when their own reads succeed, so these values act as
        /// fallbacks. A suppressed entry is only marked sick and is never read further.
        /// </summary>
        private void _InitByModelOccurrence(ModelOccurrence model) {
            if (model == null) {
                IsSick = true;
            } else {
                Children = new List<OccurrenceInfo>();
                Name = model.DocName;
                FileName = model.SrcFile;
                ModelType = model.isDrawing ? ModelInfo.EModelType.drawing : ModelTypeByDocName(model.DocName);

                if (model.isSuppressed) {
                    IsSick = true;
                } else if (model.subocc != null) {
                    _InitBySubOccurrence(model.subocc);
                } else if (model.occ != null) {
                    _InitByOccurrence(model.occ);
                } else if (model.isAssembly && model.sedoc != null) {
                    // Used only when the entry has neither a sub-occurrence nor an occurrence but
                    // is an assembly with a document attached.
                    _InitByAssembly(SolidEdgeUtil.AsAssemblyDocument(model.sedoc));
                }
            }
        }

        public bool IsMainAssembly {
            get => ModelKey == "$MAINASMKEY$";
        }

        /// <summary>
        /// Chooses the type from the document name alone. For example, "Frame.asm" gives assembly
        /// and "Bolt.par" gives part. Any name without ".asm", including null handled by
        /// StringsUtil, is treated as a part.
        /// </summary>
        public static ModelInfo.EModelType ModelTypeByDocName(string docname) {
            if (StringsUtil.Contains(docname, ".asm", true))
            {
                return ModelInfo.EModelType.assembly;
            } else return ModelInfo.EModelType.part;
        }

        public string Name { get; set; }
        public string FileName { get; set; }
        public bool FileMissing { get; set; }
        public bool IsSick { get; set; }
        public bool IsMirror { get; set; }
        public string ModelKey { get; set; }
        public ModelInfo.EModelType ModelType { get; set; }
        public List<OccurrenceInfo> Children { get; protected set; }
    }
}
