/*
 * Holds the settings that say where a code loop takes its values from, and round-trips them
 * through compact JSON. FromJson never returns null: it falls back to a default instance when the
 * text is null or malformed, or when it deserializes to nothing.
 */
using System;
using Newtonsoft.Json;
using Newtonsoft.Json.Converters;
namespace GardeFen.DesignConfigAddin.Forms
{
    [Serializable]
    public class CodeLoopFormState
    {
        public enum ELoopValueSourceType { Unknown, Range, Values, Datasource }
        /// <summary>
        /// Stored as the enum name, so the JSON holds "Range" rather than 1, and reordering the
        /// enum members does not change what saved text means.
        /// </summary>
        [JsonConverter(typeof(StringEnumConverter))]
        public ELoopValueSourceType LoopValueSource;
        public string RangeFrom;
        public string RangeTo;
        public string RangeStep;
        public InputField.EExternalSourceType ExternalSource;
        public string ExternalDbConnString;
        public string ExternalDbQuery;
        public string ExternalExcelFile;
        public string ExternalExcelRange;
        public bool ExternalExcelHasHeader;
        public string ExternalDataFile;
        [JsonConverter(typeof(StringEnumConverter))]
        public InputField.EExternalFieldSepType ExternalDataFileSep;
        public bool ExternalDataFileHasHeader;
        public static CodeLoopFormState FromJson(string jsonData)
        {
            CodeLoopFormState codeLoopFormState = null;
            // Any parse error is swallowed on purpose; the null check below then supplies an empty
            // state.
            try { codeLoopFormState = JsonConvert.DeserializeObject<CodeLoopFormState>(jsonData); } 
            catch { }
            if (codeLoopFormState == null)
                codeLoopFormState = new CodeLoopFormState();
            return codeLoopFormState;
        }
        public string ToJson()
        {
            return JsonConvert.SerializeObject(this, Formatting.None);
        }
    }
}
