/*
 * Option structs and an open-strategy enum passed to SolidEdgeActions operations. Every flag in
 * each Default is false, and QuickSheetOptions relies on default(T) to get that.
 */
using SWF = System.Windows.Forms;
using SED = SolidEdge.Draft.Interop;
using SolidEdge.Draft.Interop;
using System.Windows;
using SolidEdge.Framework.Interop;
namespace GardeFen.DesignConfigAddin {
    internal partial class SolidEdgeActions {
        public struct QuickSheetOptions {
            public static QuickSheetOptions Default { get => default(QuickSheetOptions); }
            public bool RetrieveDims;
            public bool ArrangeDims;
            public bool AutoscaleViews;
        }

        /// <summary>
        /// Default sets each flag to false explicitly, which matches what
        /// default(SetConfigMembersOptions) would give.
        /// </summary>
        public struct SetConfigMembersOptions {
            public static SetConfigMembersOptions Default
                => new SetConfigMembersOptions {
                    IndividualSwitch = false,
                    SwitchValue = false,
                    CreateOrSave = false
                };
            public bool IndividualSwitch;
            public bool SwitchValue;
            public bool CreateOrSave;
        }

        public struct SaveAsOptions {
            public bool SaveAsCopy;
            public bool RenameDraftFiles;
            public bool SuppressWarnings;
            public bool PackAndGo;
            public bool AllowExportFormats;
            public bool SyncPartNum;
            public string seACadIniPath;
            public static SaveAsOptions Default { get => new SaveAsOptions { SaveAsCopy = false, RenameDraftFiles = false, SuppressWarnings = false, PackAndGo = false, AllowExportFormats = false, SyncPartNum = false, seACadIniPath = "" }; }
        }

        /// <summary>
        /// The numeric values are set explicitly, so they stay the same if the members are
        /// reordered.
        /// </summary>
        public enum E_OpenStrategy {
            OpenActivate = 0,
            OpenNoActivate = 1,
            OpenAutoSwitchBack = 2,
        }
    }
}
