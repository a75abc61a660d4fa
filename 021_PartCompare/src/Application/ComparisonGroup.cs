/*
 * Holds one named group of comparison rows and can be serialized with XmlSerializer. It is filled
 * either from ready-made items or by pairing same-named properties from a reference and a modified
 * property set. A property found on only one side gets AppConstants.NA on the other.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Xml.Serialization;
using PartCompare.Domain.Entities;

namespace PartCompare.Application
{
    public class ComparisonGroup
    {
        [XmlAttribute] public string Id;

        [XmlElement] public string Name;

        [XmlArray] public List<ComparisonItem> Items;

        /// <summary>
        /// XmlSerializer needs this parameterless constructor, and the property-based constructor
        /// chains here so Items is never null.
        /// </summary>
        public ComparisonGroup()
        {
            Items = new List<ComparisonItem>();
        }

        public ComparisonGroup(string id, IEnumerable<ComparisonItem> items)
        {
            Id = id;
            Name = Id.CamelCaseToOrdinaryString();
            Items = items.ToList();
        }

        public ComparisonGroup(string id, DocumentProperties referenceModelProperties,
            DocumentProperties modifiedModelProperties, bool skipProperties = true) : this()
        {
            if (referenceModelProperties == null || modifiedModelProperties == null)
            {
                throw new ArgumentNullException("items");
            }

            try
            {
                string[] skips = {AppConstants.CenterOfGravityProperty, AppConstants.SurfaceAreaProperty, AppConstants.VolumeProperty};

                Id = id;
                Name = Id.CamelCaseToOrdinaryString();

                // Only valid properties whose Group equals the id are kept. A duplicate Name makes
                // ToDictionary throw, and the catch below then leaves Items empty.
                var refProperties = referenceModelProperties.Where(x => x.Group == id && x.IsValid)
                    .ToDictionary(x => x.Name, x => x.Value);
                var modProperties = modifiedModelProperties.Where(x => x.Group == id && x.IsValid)
                    .ToDictionary(x => x.Name, x => x.Value);

                // Union yields each name once, with modified keys first. For example, ref {A,B}
                // and mod {B,C} give rows B, C (reference NA), A (modified NA).
                foreach (var key in modProperties.Keys.Union(refProperties.Keys))
                {
                    // When skipProperties is true, which is the default, the centre of gravity,
                    // surface area and volume rows are dropped.
                    if (skips.Contains(key) && skipProperties) continue;
                    var referenceValue = (refProperties.ContainsKey(key) ? refProperties[key] : AppConstants.NA).Trim();
                    var modifiedValue = (modProperties.ContainsKey(key) ? modProperties[key] : AppConstants.NA).Trim();
                    Items.Add(new ComparisonItem(key, referenceValue, modifiedValue));
                }
            }
            catch
            {
                // ignored
            }
        }
    }
}
