/*
 * Describes one model feature by its internal and displayed names and its suppressed state. It
 * prints as its display name and can be compared directly against a plain string that holds either
 * name.
 */
using System;
using SolidEdge.Assembly.Interop;
namespace GardeFen.DesignConfigAddin {
    public class FeatureInfo {
        public string SystemName { get; set; }
        public string DisplayName { get; set; }
        public bool IsSuppressed;

        public FeatureInfo(string systemName, string displayName, bool isSuppressed) {
            SystemName = systemName;
            DisplayName = displayName;
            IsSuppressed = isSuppressed;
        }

        public override string ToString() {
            return DisplayName ?? string.Empty;
        }

        /// <summary>
        /// A string matches when it equals DisplayName or SystemName with ordinal string equality.
        /// Any other argument falls back to object reference equality.
        /// </summary>
        public override bool Equals(object obj) {
            var s = obj as string;
            if (s != null) {
                if (DisplayName == s) return true;
                if (SystemName == s) return true;
                return false;
            }
            return base.Equals(obj);
        }

        public override int GetHashCode() {
            return base.GetHashCode();
        }
    }
}
