// Stand-in (CAD host): what a document holds besides its geometry: variables, property sets,
// summary information, selection and face styles.
namespace SolidEdgeHost
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Globalization;
    using System.Linq;
    using System.Text.RegularExpressions;
    using SEF = SolidEdge.Framework.Interop;

    public partial class Variables : SEF.Variables
    {
        private readonly Document document;

        internal Variables(Document document)
        {
            this.document = document;
        }

        public List<Variable> List { get; } = new List<Variable>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, v => v.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public Variable Find(string name) => List.FirstOrDefault(v => string.Equals(v.Name, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>A new variable; a numeric formula is read in the document's unit of <paramref name="UnitsType"/> (default: no unit).</summary>
        public object Add(string pName, string pFormula, object UnitsType = null)
        {
            if (Find(pName) != null) throw new ArgumentException("The variable " + pName + " exists already.");
            int type = UnitsType == null || UnitsType is System.Reflection.Missing ? (int)SEF.UnitTypeConstants.igUnitScalar : Convert.ToInt32(UnitsType);
            var variable = new Variable(this, pName, type);
            List.Add(variable);
            variable.Formula = pFormula;
            document.Dirty = true;
            return variable;
        }

        /// <summary>Sets the formula of a variable (a variable not there yet is added without unit).</summary>
        public void Edit(string Name, string Formula)
        {
            var variable = Find(Name);
            if (variable == null)
            {
                Add(Name, Formula);
                return;
            }
            variable.Formula = Formula;
            document.Dirty = true;
        }

        public object Translate(string VariableName)
        {
            return Find(VariableName) ?? throw new ArgumentException("No variable " + VariableName + ".");
        }

        /// <summary>The variables whose name matches the pattern (* and ? wildcards).</summary>
        public object Query(string pFindCriterium, object NamedBy = null, object VarType = null, object CaseInsensitive = null)
        {
            // NamedBy and VarType are ignored, so every variable whose name matches the pattern is
            // returned, unlike Solid Edge, where these arguments narrow the query by kind of name
            // (system, display or both) and by kind of variable (variables, dimensions or both).
            var options = CaseInsensitive is bool b && !b ? RegexOptions.None : RegexOptions.IgnoreCase;
            var regex = new Regex("^" + Regex.Escape(pFindCriterium ?? "*").Replace("\\*", ".*").Replace("\\?", ".") + "$", options);
            var result = new VariableList();
            result.List.AddRange(List.Where(v => regex.IsMatch(v.Name)));
            return result;
        }

        /// <summary>Sets a variable the host keeps itself (e.g. a physical property), adding it when missing.</summary>
        public void SetSystemValue(string name, double value, int unitsType)
        {
            var variable = Find(name);
            if (variable == null)
            {
                variable = new Variable(this, name, unitsType);
                List.Add(variable);
            }
            variable.Restore("", value);
        }

        /// <summary>The value in database units that a formula gives: a number in the document's unit, or another variable's name.</summary>
        internal double Evaluate(string formula, int unitsType)
        {
            string text = (formula ?? "").Trim().TrimStart('=').Trim();
            var other = Find(text);
            if (other != null) return other.Value;
            // Only a plain number in the document's unit or the exact name of one other variable
            // is accepted, unlike Solid Edge, whose formulas may be arithmetic expressions and
            // functions over other variables.
            return Convert.ToDouble(((UnitsOfMeasure)document.UnitsOfMeasure).ParseUnit(unitsType, text), CultureInfo.InvariantCulture);
        }
    }

    [System.Reflection.DefaultMember("Item")]
    public partial class VariableList : IEnumerable
    {
        public List<Variable> List { get; } = new List<Variable>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, v => v.Name);

        public IEnumerator GetEnumerator() => List.GetEnumerator();
    }

    /// <summary>A variable: Value in database units; Formula as typed (a number in the document's unit, or a variable name).</summary>
    public partial class Variable : SEF.variable
    {
        private readonly Variables owner;
        private string formula = "";

        internal Variable(Variables owner, string name, int unitsType)
        {
            this.owner = owner;
            Name = name;
            UnitsType = unitsType;
        }

        public string Name { get; set; }

        public string DisplayName
        {
            get => Name;
            set => Name = value;
        }

        public double Value { get; set; }

        public string Formula
        {
            get => formula;
            set
            {
                // The value is computed once, when the formula is set, and does not follow later
                // changes to a variable the formula names, unlike Solid Edge, where dependent
                // variables update when the variables their formulas use change.
                Value = owner.Evaluate(value, UnitsType);
                formula = value ?? "";
            }
        }

        public int UnitsType { get; internal set; }

        public void Delete() => owner.List.Remove(this);

        internal void Restore(string savedFormula, double savedValue)
        {
            formula = savedFormula;
            Value = savedValue;
        }
    }

    /// <summary>The property sets of a document, in the order the callers index them (4 = Custom, 7 = MechanicalModeling: material, styles, then the material values the calculators report by position; the density is the part variable PhysicalProperties_Density).</summary>
    public partial class PropertySets : SEF.PropertySets
    {
        internal static readonly string[][] Standard =
        {
            new[] { "SummaryInformation", "Title", "Subject", "Author", "Keywords", "Comments" },
            new[] { "ExtendedSummaryInformation", "Status", "Username" },
            new[] { "DocumentSummaryInformation", "Category", "Manager", "Company" },
            new[] { "Custom" },
            new[] { "ProjectInformation", "Document Number", "Revision", "Project Name" },
            new[] { "Reserved" }, // the callers name no sixth set; they index the seventh by position
            new[] { "MechanicalModeling", "Material", "Face Style", "Fill Style", "VSPlus Style", "Coef. of Thermal Exp", "Thermal Conductivity", "Specific Heat", "Modulus of Elasticity", "Poisson's Ratio", "Yield Stress", "Ultimate Stress", "Elongation" },
        };

        public PropertySets()
        {
            foreach (var set in Standard)
            {
                var properties = new Properties(set[0]);
                foreach (var name in set.Skip(1)) properties.List.Add(new Property(properties, name, ""));
                List.Add(properties);
            }
        }

        public List<Properties> List { get; } = new List<Properties>();

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, p => p.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public Properties Set(string name) => List.First(p => p.Name == name);

        /// <summary>The file the sets were opened from (file-properties use); Save writes them back to it.</summary>
        public string FileName { get; protected set; }

        public virtual void Save()
        {
        }

        public virtual void Open(string Filename, bool ReadOnly = false)
        {
            throw new NotSupportedException("Only the file-properties object opens files.");
        }

        public virtual void Close()
        {
        }
    }

    public partial class Properties : SEF.Properties
    {
        internal Properties(string name)
        {
            Name = name;
        }

        public List<Property> List { get; } = new List<Property>();

        public string Name { get; }

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, p => p.Name);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public Property Find(string name) => List.FirstOrDefault(p => string.Equals(p.Name, name, StringComparison.OrdinalIgnoreCase));

        /// <summary>Adds a property; a property of that name already there takes the new value.</summary>
        public object Add(object Name, object Value)
        {
            string name = Convert.ToString(Name, CultureInfo.InvariantCulture);
            var property = Find(name);
            if (property == null)
            {
                property = new Property(this, name, Value);
                List.Add(property);
            }
            else
            {
                property.Value = Value;
            }
            return property;
        }

        /// <summary>
        /// Does nothing: changes already stand in the set's list and reach a file only when the
        /// document is saved, whereas in Solid Edge Properties.Save is the call that commits
        /// changes to the property set.
        /// </summary>
        public void Save()
        {
        }

        internal string Get(string name) => Convert.ToString(Find(name)?.Value, CultureInfo.InvariantCulture) ?? "";

        internal void Put(string name, object value)
        {
            var property = Find(name);
            if (property == null) Add(name, value);
            else property.Value = value;
        }
    }

    public partial class Property : SEF.Property
    {
        private readonly Properties owner;

        internal Property(Properties owner, string name, object value)
        {
            this.owner = owner;
            Name = name;
            Value = value;
        }

        public string Name { get; }

        public object Value { get; set; }

        public void Delete() => owner.List.Remove(this);
    }

    /// <summary>Summary information, read from and written to the document's property sets.</summary>
    public partial class SummaryInfo : SEF.SummaryInfo
    {
        private readonly PropertySets sets;

        internal SummaryInfo(PropertySets sets)
        {
            this.sets = sets;
        }

        private Properties Summary => sets.Set("SummaryInformation");

        private Properties Project => sets.Set("ProjectInformation");

        public string Author { get => Summary.Get("Author"); set => Summary.Put("Author", value); }
        public string Title { get => Summary.Get("Title"); set => Summary.Put("Title", value); }
        public string Subject { get => Summary.Get("Subject"); set => Summary.Put("Subject", value); }
        public string Keywords { get => Summary.Get("Keywords"); set => Summary.Put("Keywords", value); }
        public string Comments { get => Summary.Get("Comments"); set => Summary.Put("Comments", value); }
        public string DocumentNumber { get => Project.Get("Document Number"); set => Project.Put("Document Number", value); }
        public string RevisionNumber { get => Project.Get("Revision"); set => Project.Put("Revision", value); }
        public string ProjectName { get => Project.Get("Project Name"); set => Project.Put("Project Name", value); }
    }

    public partial class SelectSet : SEF.SelectSet
    {
        public List<object> List { get; } = new List<object>();

        /// <summary>Raised (for the host window) when the selection changes.</summary>
        public event EventHandler Changed;

        public int Count => List.Count;

        public object Item(object Index) => Collection.Get(List, Index, o => o.ToString());


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public object this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public void Add(object Dispatch)
        {
            if (!List.Contains(Dispatch)) List.Add(Dispatch);
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public void Remove(object Index)
        {
            List.Remove(Item(Index));
            Changed?.Invoke(this, EventArgs.Empty);
        }

        public void RemoveAll()
        {
            List.Clear();
            Changed?.Invoke(this, EventArgs.Empty);
        }
    }

    public partial class FaceStyles : SEF.FaceStyles
    {
        public List<FaceStyle> List { get; } = new List<FaceStyle>();

        public int Count => List.Count;

        public SEF.FaceStyle Item(object Index) => Collection.Get(List, Index, f => f.StyleName);


        [System.Runtime.CompilerServices.IndexerName("Default")]

        public SEF.FaceStyle this[object Index] => Item(Index);

        public IEnumerator GetEnumerator() => List.GetEnumerator();

        public SEF.FaceStyle Add(string StyleName, string ParentName)
        {
            if (List.Any(f => f.StyleName == StyleName)) throw new ArgumentException("The face style " + StyleName + " exists already.");
            var style = new FaceStyle { StyleName = StyleName };
            var parent = List.FirstOrDefault(f => f.StyleName == ParentName);
            if (parent != null) style.CopyFrom(parent);
            List.Add(style);
            return style;
        }
    }

    public partial class FaceStyle : SEF.FaceStyle
    {
        public string StyleName { get; set; }
        public double AmbientRed { get; set; }
        public double AmbientGreen { get; set; }
        public double AmbientBlue { get; set; }
        public double DiffuseRed { get; set; }
        public double DiffuseGreen { get; set; }
        public double DiffuseBlue { get; set; }
        public double Opacity { get; set; } = 1;

        internal void CopyFrom(FaceStyle other)
        {
            AmbientRed = other.AmbientRed; AmbientGreen = other.AmbientGreen; AmbientBlue = other.AmbientBlue;
            DiffuseRed = other.DiffuseRed; DiffuseGreen = other.DiffuseGreen; DiffuseBlue = other.DiffuseBlue;
            Opacity = other.Opacity;
        }
    }
}
