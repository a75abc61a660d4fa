using System.Xml.Serialization;

namespace PartCompare.Domain.Entities
{
    /// <summary>
    /// One compared value: its name with the text of the reference and of the modified model.
    /// </summary>
    public class ComparisonItem
    {
        [XmlAttribute] public string Name;

        [XmlElement] public string ReferenceValue;

        [XmlElement] public string ModifiedValue;

        /// <summary>
        /// XmlSerializer needs this constructor.
        /// </summary>
        public ComparisonItem()
        {
        }

        public ComparisonItem(string name, string referenceValue, string modifiedValue)
        {
            Name = name;
            ReferenceValue = referenceValue;
            ModifiedValue = modifiedValue;
        }
    }
}
