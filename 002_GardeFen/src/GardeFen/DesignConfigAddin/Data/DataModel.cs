// The add-in's data model (written from its callers; the first commit does not hold it). A
// DataModel is kept as JSON in the assembly document's add-in storage (AddInStorage.StorageManager).
namespace GardeFen.DesignConfigAddin
{
    using System;
    using System.Collections.Generic;
    using Newtonsoft.Json;
    using Newtonsoft.Json.Converters;

    /// <summary>Everything the add-in keeps for one assembly: models, inputs, rules and resource files.</summary>
    public class DataModel
    {
        public string Version { get; set; }
        public bool Activated { get; set; }
        public List<ModelInfo> Models { get; set; } = new List<ModelInfo>();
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
        public string RelPath { get; set; }
        public string Refkey { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public EModelType Type { get; set; }
        public int Position { get; set; }
        public bool Selected { get; set; }
        [JsonIgnore]
        public bool IsFileMissing { get; set; }
        public List<ModelAction> ModelActions { get; set; } = new List<ModelAction>();
    }

    /// <summary>One action of a model: its type and parameters, run when the rules are played.</summary>
    public class ModelAction
    {
        public enum EActionType { placepart, cadcommand, draftupdate, quicksheet, facestyleset, featuresuppress, materialset, modelremove, modelreplace, modelrename, modelconfig, modelsaveas, propertyset, variableset, coderemarks, codecommand, codeeval, callsubconfig, codegroup, codegroupend, codeloop, codeloopnext, viewconfig }

        public enum EActionCat { CatModeling, CatParameters, CatDrafting, CatWorkflow }

        public string ID { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public EActionType ActionType { get; set; }
    }

    /// <summary>An input of the configuration form.</summary>
    public class InputField
    {
        public enum EFieldDataType { String, Number, integer, boolean }
        public enum EFieldControlType { textbox, dropdown, radios, checkbox }
        public enum EFieldUomType { none, length, angle }
        public enum EValueSourceType { tabular, expression, external }
        public enum EExternalSourceType { excel, datafile, database }
        public enum EExternalFieldSepType { automatic, comma, semicolon, pipes, spaces }

        public string ID { get; set; }
        public string Name { get; set; }
        public int Position { get; set; }
        public List<FieldValue> Values { get; set; } = new List<FieldValue>();
    }

    /// <summary>One value an input offers.</summary>
    public class FieldValue
    {
        public FieldValue()
        {
        }

        public FieldValue(string field, string value)
        {
            Field = field;
            Value = value;
        }

        public string Field { get; set; }
        public object Value { get; set; }
    }

    /// <summary>A rule of the data model.</summary>
    public class RuleItem
    {
        public enum ERuleType { expression, condtable, truthtable, varbinding, propbinding, renamerule }

        public string ID { get; set; }
        public string Name { get; set; }
        [JsonConverter(typeof(StringEnumConverter))]
        public ERuleType RuleType { get; set; }
    }

    /// <summary>A row of a condition table rule.</summary>
    public class ConditionRow
    {
        public enum ECondRowType { inrow, outrow, boolean }
        public enum ESegmentType { Base, Text, Item, Prop, Vars, Func, Data }
    }

    /// <summary>A file kept inside the data model (images, style sheets, host files).</summary>
    public class FileResourceItem
    {
        public string Name { get; set; }
        public byte[] Data { get; set; }
    }

    /// <summary>A variable of a model, as the rules see it.</summary>
    public class VariableItem
    {
        public string Name { get; set; }
    }

    /// <summary>A file property of a model, as the rules see it.</summary>
    public class PropertyItem
    {
        public enum EPropertyDataType { text, numeric, date, boolean }

        public string Name { get; set; }
    }

    /// <summary>The state of one input of the played form.</summary>
    public class WebFormFieldState
    {
        public InputField field { get; set; }
        public string CurrentValue { get; set; }
    }
}

namespace GardeFen.DesignConfigAddin
{
    using Newtonsoft.Json;
    using Newtonsoft.Json.Converters;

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
