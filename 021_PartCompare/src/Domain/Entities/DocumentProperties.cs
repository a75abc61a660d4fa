using System.Collections.Generic;

namespace PartCompare.Domain.Entities
{
    /// <summary>
    /// One property of a model as text, in the group (property set) it belongs to.
    /// </summary>
    public class DocumentProperty
    {
        public string Group { get; set; }

        public string Name { get; set; }

        public string Value { get; set; }

        /// <summary>
        /// A property without a name or a value takes no part in a comparison.
        /// </summary>
        public bool IsValid
        {
            get { return !string.IsNullOrEmpty(Name) && Value != null; }
        }

        public DocumentProperty()
        {
        }

        public DocumentProperty(string group, string name, string value)
        {
            Group = group;
            Name = name;
            Value = value;
        }
    }

    /// <summary>
    /// The properties of one model, in every group.
    /// </summary>
    public class DocumentProperties : List<DocumentProperty>
    {
        public DocumentProperties()
        {
        }

        public DocumentProperties(IEnumerable<DocumentProperty> properties) : base(properties)
        {
        }
    }
}
