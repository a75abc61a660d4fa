// The add-in's data model. A
// DataModel is kept as JSON in the assembly document's add-in storage (AddInStorage.StorageManager),
// enums by name. Flags the add-in only computes while it runs are not saved ([JsonIgnore]).
namespace GardeFen.DesignConfigAddin
{
    using System;
    using System.Collections.Generic;
    using System.Linq;
    using Newtonsoft.Json;
    using Newtonsoft.Json.Converters;

    /// <summary>Everything the add-in keeps for one assembly: models, inputs, rules and resource files.</summary>
    public class DataModel
    {
        /// <summary>The data format's version ("2024.0", "2025.0"…).</summary>
        public string Version { get; set; }

        /// <summary>Whether the configurator is switched on for the assembly.</summary>
        public bool Activated { get; set; }

        /// <summary>The assembly and its occurrences, by reference key.</summary>
        public Dictionary<string, ModelInfo> Models { get; set; } = new Dictionary<string, ModelInfo>();

        public List<ModelInfo> DraftModels { get; set; } = new List<ModelInfo>();

        public List<InputField> Inputs { get; set; } = new List<InputField>();

        public List<RuleItem> Rules { get; set; } = new List<RuleItem>();

        public List<FileResourceItem> Resources { get; set; } = new List<FileResourceItem>();
    }

    /// <summary>A model of the assembly (the assembly itself, an occurrence or a drawing) and its actions.</summary>
    public class ModelInfo
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EModelType { unknown, assembly, assembly_alt, assembly_fam, assembly_int, part, part_alt, part_cpy, part_fam, part_int, pattern_item, drawing }

        public string ID { get; set; }
        public string Name { get; set; }
        public string File { get; set; }
        /// <summary>The file relative to the assembly's folder.</summary>
        public string RelPath { get; set; }
        /// <summary>The host's reference key of the occurrence (or the main assembly's key); a field, since the replace action passes it by reference for the new key.</summary>
        public string Refkey;
        public string FieldRef { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public EModelType Type { get; set; }
        public int Position { get; set; }
        public bool Selected { get; set; }
        /// <summary>A model the runner skips.</summary>
        public bool Suppressed { get; set; }
        /// <summary>A second model on the same reference key.</summary>
        public bool Duplicated { get; set; }
        /// <summary>The assembly page marks models to check ("CHECK") while it rebuilds its tree.</summary>
        [JsonIgnore]
        public string Tag { get; set; }
        public string Notes { get; set; }
        // Fields, since the host look-ups fill them by reference.
        public string DocNum;
        public string DocRev;
        public string DocPrj;
        public List<ModelAction> ModelActions { get; set; } = new List<ModelAction>();

        [JsonIgnore]
        public bool IsFileMissing { get; set; }
        [JsonIgnore]
        public bool IsSick { get; set; }
        [JsonIgnore]
        public bool ModelUpdated { get; set; }
    }

    /// <summary>One action of a model: its type and parameters, run in position order when the rules are played.</summary>
    public class ModelAction
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EActionType { placepart, cadcommand, draftupdate, quicksheet, facestyleset, featuresuppress, materialset, modelremove, modelreplace, modelrename, modelconfig, modelsaveas, propertyset, variableset, coderemarks, codecommand, codeeval, callsubconfig, codegroup, codegroupend, codeloop, codeloopnext, viewconfig }

        [JsonConverter(typeof(StringEnumConverter))]
        public enum EActionCat { CatModeling, CatParameters, CatDrafting, CatWorkflow }

        public string ID { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public EActionType Type { get; set; }
        public string Version { get; set; }
        public int Position { get; set; }
        /// <summary>Nesting level inside groups and loops.</summary>
        public int Indent { get; set; }
        /// <summary>The expression giving the action's value.</summary>
        public string Expression { get; set; }
        /// <summary>The host entity the action works on (variable, property, feature, view…).</summary>
        public string RefEntity { get; set; }
        /// <summary>The name the user gave the entity, when it differs.</summary>
        public string UserEntity { get; set; }
        public string Tag { get; set; }
        public Dictionary<string, string> Parameters { get; set; } = new Dictionary<string, string>();
        public bool Suppressed { get; set; }
        public bool Deferred { get; set; }
        public bool Conditioned { get; set; }
        public string RunCondition { get; set; }
        public bool ErrorProtected { get; set; }
        public bool UseModelOverride { get; set; }
        public string ModelOverrideExp { get; set; }
        public bool Breakpointed { get; set; }

        [JsonIgnore]
        public string UserOrRefEntity => string.IsNullOrEmpty(UserEntity) ? RefEntity : UserEntity;

        /// <summary>Whether the action's tag text holds the given tag, e.g. "(SUPPRESSION)".</summary>
        public bool HasExtraTag(string tag)
        {
            return !string.IsNullOrEmpty(Tag) && !string.IsNullOrEmpty(tag) && Tag.IndexOf(tag, StringComparison.OrdinalIgnoreCase) >= 0;
        }
    }

    /// <summary>An input of the configuration form.</summary>
    public class InputField
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EFieldDataType { unknown, @string, @double, integer, boolean, String = @string, Number = @double }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EFieldControlType { textbox, dropdown, radios, checkbox }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EFieldUomType { none, length, angle }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EValueSourceType { tabular, expression, external }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EExternalSourceType { excel, datafile, database }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EExternalFieldSepType { automatic, comma, semicolon, pipes, spaces }

        public string Name { get; set; }
        public string Label { get; set; }
        public string Description { get; set; }
        public int Position { get; set; }
        public EFieldDataType DataType { get; set; }
        public EFieldControlType ControlType { get; set; }
        public EFieldUomType UomType { get; set; }
        public bool Required { get; set; }
        public bool Suppressed { get; set; }
        /// <summary>Option tags of the input (e.g. DYNIMAGE).</summary>
        public string Options { get; set; }
        public string Image { get; set; }
        public string InitialValue { get; set; }
        public string ImpliedValue { get; set; }
        public string ValidateRule { get; set; }
        public string ValidateMsg { get; set; }
        public string VisibleRule { get; set; }
        /// <summary>Where the values come from: the list below, an expression or an external table.</summary>
        public EValueSourceType SourceType { get; set; }
        public string ExpressionValues { get; set; }
        public EExternalSourceType ExternalSource { get; set; }
        public string ExternalExcelFile { get; set; }
        public string ExternalExcelRange { get; set; }
        public bool ExternalExcelHasHeader { get; set; }
        public string ExternalDataFile { get; set; }
        public EExternalFieldSepType ExternalDataFileSep { get; set; }
        public bool ExternalDataFileHasHeader { get; set; }
        public string ExternalDbConnString { get; set; }
        public string ExternalDbQuery { get; set; }
        public List<FieldValue> Values { get; set; } = new List<FieldValue>();

        /// <summary>A check box over string values lets several values be chosen at once.</summary>
        [JsonIgnore]
        public bool IsMultivalueField => ControlType == EFieldControlType.checkbox && DataType == EFieldDataType.@string;
    }

    /// <summary>One value an input offers, with its prompt, image, tags and rules.</summary>
    public class FieldValue
    {
        public FieldValue()
        {
        }

        public object Value { get; set; }
        public string Prompt { get; set; } = "";
        public string Image { get; set; } = "";
        public string Tags { get; set; } = "";
        public string EnableRule { get; set; } = "";
        public string SelectRule { get; set; } = "";

        [JsonIgnore]
        public string StringValue => Value == null ? string.Empty : Convert.ToString(Value, System.Globalization.CultureInfo.InvariantCulture);
    }

    /// <summary>A rule of the data model.</summary>
    public class RuleItem
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum ERuleType { expression, condtable, truthtable, varbinding, propbinding, renamerule }

        public string Name { get; set; }
        public ERuleType RuleType { get; set; }
        public InputField.EFieldDataType DataType { get; set; }
        /// <summary>Reference key of the model the rule drives.</summary>
        public string ModelRef { get; set; }
        /// <summary>Driven property as "category/name".</summary>
        public string PropRef { get; set; }
        public string VarRef { get; set; }
        public string VarUom { get; set; }
        public string SimpleExp { get; set; }
        /// <summary>Number of value columns of a truth table.</summary>
        public int Columns { get; set; }
        public List<ConditionRow> Conditions { get; set; } = new List<ConditionRow>();
    }

    /// <summary>A row of a condition or truth table rule, or a segment of a rename rule.</summary>
    public class ConditionRow
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum ECondRowType { inrow, outrow, boolean }
        [JsonConverter(typeof(StringEnumConverter))]
        public enum ESegmentType { Base, Text, Item, Prop, Vars, Func, Data }

        public string Name { get; set; }
        public ECondRowType RowType { get; set; }
        public ESegmentType SegmentType { get; set; }
        public string Expression { get; set; }
        /// <summary>"OR" joins the row to the next one; empty means AND.</summary>
        public string Operator { get; set; }
        public List<string> Columns { get; set; }
    }

    /// <summary>A file kept inside the data model (images, style sheets, host files), its content as Base64.</summary>
    public class FileResourceItem
    {
        public string Name { get; set; }
        /// <summary>The file it was taken from.</summary>
        public string Source { get; set; }
        public long Size { get; set; }
        public string Content { get; set; }
    }

    /// <summary>A file property of a model.</summary>
    public class PropertyItem
    {
        [JsonConverter(typeof(StringEnumConverter))]
        public enum EPropertyDataType { text, numeric, date, boolean }

        /// <summary>The property set's name.</summary>
        public string Category { get; set; }
        public string Name { get; set; }
        public string Value { get; set; }
        public EPropertyDataType Type { get; set; }

        /// <summary>The expression type a value of this property checks against.</summary>
        public string GetRDType => Type == EPropertyDataType.numeric ? "double" : Type == EPropertyDataType.boolean ? "boolean" : "string";

        /// <summary>"category/name", as rules and actions refer to a property.</summary>
        public string FullyQualifiedPropName()
        {
            return Category + "/" + Name;
        }
    }

    /// <summary>The state of one input while the form is played.</summary>
    public class WebFormFieldState
    {
        public InputField field { get; set; }
        public string InitialValue { get; set; }
        public string CurrentValue { get; set; }
        public object TypedValue { get; set; }
        public bool Visibile { get; set; }
        public bool FieldWillBeVisible { get; set; }
        public bool ValueUpdated { get; set; }
        public bool ValidationFailure { get; set; }
        public string ValidationMessage { get; set; }
        public bool DynamicImageTag { get; set; }
        public string DynamicImageDefault { get; set; }
        /// <summary>Visibility of each listed value, by value.</summary>
        public Dictionary<string, bool> ValueVisibile { get; set; } = new Dictionary<string, bool>();
        public Dictionary<string, bool> NewValueVisibile { get; set; } = new Dictionary<string, bool>();

        /// <summary>Separator of the values of a multi-value (check box list) field, as the player page joins them.</summary>
        public const char MultiValueSeparator = '|';

        /// <summary>Records the visibility a value of the field gets on this pass.</summary>
        public void SetNewValueVisible(string value, bool visible)
        {
            NewValueVisibile[value ?? ""] = visible;
        }

        /// <summary>True when the current value is this value or, for a multi-value field, holds it.</summary>
        public bool CurrentFieldContainsThisValue(string value)
        {
            return CurrentValues().Contains(value ?? "");
        }

        /// <summary>
        /// Sets the value (addToValues: adds it to the values of a multi-value field) or, with remove,
        /// takes it out of the current value. True when the current value changed; it is then marked updated.
        /// </summary>
        public bool SetNewValueUpdated(string value, bool addToValues, bool remove)
        {
            value = value ?? "";
            string newValue;
            if (remove)
            {
                var values = CurrentValues();
                if (!values.Remove(value)) return false;
                newValue = string.Join(MultiValueSeparator.ToString(), values);
            }
            else if (addToValues && field != null && field.IsMultivalueField)
            {
                var values = CurrentValues();
                if (values.Contains(value)) return false;
                values.Add(value);
                newValue = string.Join(MultiValueSeparator.ToString(), values);
            }
            else
            {
                newValue = value;
            }
            if (newValue == (CurrentValue ?? "")) return false;
            CurrentValue = newValue;
            ValueUpdated = true;
            return true;
        }

        private List<string> CurrentValues()
        {
            if (string.IsNullOrEmpty(CurrentValue)) return new List<string>();
            if (field == null || !field.IsMultivalueField) return new List<string> { CurrentValue };
            return CurrentValue.Split(MultiValueSeparator).Where(v => v != "").ToList();
        }
    }

    /// <summary>A field of a structure value (a loop's item fields, a sub-configuration's inputs).</summary>
    public class FieldType
    {
        public string Name { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public InputField.EFieldDataType DataType { get; set; }
        public string Label { get; set; }
        public string Description { get; set; }
        public string Expression { get; set; }
        public int Position { get; set; }
        public bool Required { get; set; }
    }
}
