/*
 * Builds a flat list of PropertyItem entries (category, name, value text, type) from a Solid Edge
 * file's properties. If the running application returns a document for the file, the
 * document-based GetProperties overload does the work with the same filters. Otherwise the file
 * must exist on disk, and its property sets are opened through a COM PropertySets object and
 * walked set by set. Each set is filtered by excluded category, then either reduced to fixed named
 * fields (enumOnly) or read property by property with type and name filters. COM wrappers are
 * released inside the loops, and the property sets are closed before the list is returned.
 */
using System;
using System.Collections.Generic;
using System.Globalization;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using SolidEdge.Framework.Interop;
using SolidEdge.PropAuto.Interop;
using PropertySets = SolidEdge.PropAuto.Interop.PropertySets;

namespace GardeFen.DesignConfigAddin
{
    public partial class SolidEdgeUtil
    {
        /// <summary>
        /// File dosyasının içindeki tüm ObjectProperties'leri listelenir.
        /// </summary>
        public static List<PropertyItem> GetProperties(SolidEdge.Framework.Interop.Application seApp, string seFile,
            IEnumerable<string> excludedCategories,
            IEnumerable<string> excludedProps,
            bool stringOnly, bool enumOnly)
        {
            // Eğer dosya açık ise, property listesini Activate edilen dokümandan alıyoruz.
            bool readOnly;
            // A non-null result returns early, so the storage path below runs only when the lookup
            // finds no document for the file.
            var doc = SolidEdgeUtil.GetDocumentFromFile(seApp, seFile, SolidEdgeUtil.OpenModeEnum.LocateOnly, out readOnly);
            if (doc != null)
                return GetProperties(doc, excludedCategories, excludedProps, stringOnly, enumOnly);

            // Doküman açık değil ise storage'dan okuma işlemi yapılacak.
            if (!File.Exists(seFile))
                throw new FileNotFoundException($"File not found: {seFile}");

            // The COM object is created by class GUID through the host activation helper; the cast
            // to IJPropertySets is needed because Open is reached through that interface.
            var propertySets = (PropertySets)SolidEdgeHost.Activation.CreateInstance(new Guid("AED8FE60-3129-11D1-BC83-0800360E1E02"));
            ((IJPropertySets)propertySets).Open(seFile, true);

            var propertyItems = new List<PropertyItem>();
            // A null or empty collection yields an empty list rather than an exception.
            if (propertySets == null || propertySets.Count == 0) return propertyItems;

            foreach (IJProperties properties in propertySets)
            {
                var categoryName = properties.Name;
                // The match ignores case, so an exclusion of "summaryinformation" also skips a set
                // named "SummaryInformation".
                if (excludedCategories != null && excludedCategories.Contains(categoryName, StringComparer.OrdinalIgnoreCase))
                    continue;

                // For the five known set names, only fixed fields read by property ID are added,
                // and continue skips the full property loop; any other set name falls through to
                // that loop.
                if (enumOnly)
                {
                    switch (categoryName.ToLowerInvariant())
                    {
                        case "summaryinformation":
                            // A null Value() becomes a null Value string through ?.; these items
                            // leave Type at its default.
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Author", Value = properties.get_PropertyByID(4).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Title", Value = properties.get_PropertyByID(2).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Subject", Value = properties.get_PropertyByID(3).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Comments", Value = properties.get_PropertyByID(6).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Keywords", Value = properties.get_PropertyByID(5).Value()?.ToString() });
                            continue;
                        case "documentsummaryinformation":
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Category", Value = properties.get_PropertyByID(2).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Company", Value = properties.get_PropertyByID(15).Value()?.ToString() });
                            continue;
                        case "extendedsummaryinformation":
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Username", Value = properties.get_PropertyByID(8).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Status", Value = properties.get_PropertyByID(7).Value()?.ToString() });
                            continue;
                        case "projectinformation":
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "DocumentNumber", Value = properties.get_PropertyByID(2).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Revision", Value = properties.get_PropertyByID(3).Value()?.ToString() });
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "ProjectName", Value = properties.get_PropertyByID(4).Value()?.ToString() });
                            continue;
                        case "mechanicalmodeling":
                            propertyItems.Add(new PropertyItem { Category = categoryName, Name = "Material", Value = properties.get_PropertyByID(3).Value()?.ToString() });
                            continue;
                    }
                }

                // Every property in the set is read, typed and possibly turned into an item.
                foreach (IJProperty property in properties)
                {
                    var propertyName = property.Name;
                    var propertyValue = property.Value;
                    var propertyType = GetPropertyType(property);

                    // With stringOnly, any property whose type is not the enum's default value is
                    // skipped before its value is converted.
                    if (stringOnly && propertyType != default(PropertyItem.EPropertyDataType))
                        continue;

                    // The plain ToString result is kept for every type except numeric and date,
                    // which are reformatted below.
                    string strPropValue = propertyValue?.ToString();
                    switch (propertyType)
                    {
                        // Invariant culture keeps output stable across locales, so 3.5 becomes
                        // "3.5" even where the system culture would give "3,5".
                        case PropertyItem.EPropertyDataType.numeric: strPropValue = ((double)propertyValue).ToString(CultureInfo.InvariantCulture); break;
                        case PropertyItem.EPropertyDataType.date: strPropValue = ((DateTime)propertyValue).ToString(CultureInfo.InvariantCulture); break;
                    }

                    // The name exclusion is checked after the value conversion, so an excluded
                    // property is still read and cast first.
                    if (excludedProps != null && excludedProps.Contains(propertyName, StringComparer.OrdinalIgnoreCase))
                        continue;

                    propertyItems.Add(new PropertyItem { Category = categoryName, Name = propertyName, Value = strPropValue, Type = propertyType });
                    // Each property wrapper is released once its item is built, since the item
                    // holds only the copied strings.
                    Marshal.ReleaseComObject(property);
                }

                Marshal.ReleaseComObject(properties);
            }

            // The sets are closed on the file before the wrapper itself is released.
            propertySets.Close();
            Marshal.ReleaseComObject(propertySets);

            return propertyItems;
        }
    }
}
