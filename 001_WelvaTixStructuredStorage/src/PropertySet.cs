/*
 * Represents one property set, caching its Property objects in a dictionary keyed by id that
 * EnumerateProperties fills on first use, guarded by m_enumerated. The indexers, Count, Contains,
 * IsUnicode and both enumerators load lazily. Refresh and Add1 only clear the flag, while Add
 * writes through Add_ and re-enumerates at once so it can return the new Property. Name lookups
 * scan the cached values case-insensitively, whereas id lookups go straight to the dictionary.
 * GetPropertyId and GetPropertyName first ask the parent collection's NameResolver and then fall
 * back to built-in tables for the known format identifiers.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Globalization;
using System.Runtime.InteropServices;

namespace WelvaTix.StructuredStorage
{
    public sealed partial class PropertySet : IEnumerable, IEnumerable<Property>, IDisposable
    {
        /// <summary>
        /// Set once EnumerateProperties has filled m_properties; clearing it makes the next reader
        /// call EnumerateProperties again.
        /// </summary>
        bool m_enumerated;
        /// <summary>
        /// IsUnicode enumerates before returning this field, so the value reflects the most recent
        /// enumeration.
        /// </summary>
        bool m_unicode;

        Guid m_formatIdentifier;
        string m_name;

        PropertySets m_parent;

        /// <summary>
        /// Keyed by property id only. Name lookups therefore scan Values, and with duplicate names
        /// the string indexer and Contains take the first match in dictionary order.
        /// </summary>
        Dictionary<int, Property> m_properties;

        internal uint m_codePage;

        #region IEnumerable Members

        /// <summary>
        /// The non-generic path shares the same lazy enumeration as the generic GetEnumerator.
        /// </summary>
        IEnumerator IEnumerable.GetEnumerator()
        {
            if (!m_enumerated)
            {
                EnumerateProperties();
            }

            return m_properties.Values.GetEnumerator();
        }

        #endregion

        /// <summary>
        /// Reading Count on a set that has not been enumerated yet triggers EnumerateProperties.
        /// </summary>
        public int Count
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumerateProperties();
                }
                return this.m_properties.Count;
            }
        }

        public Guid FormatIdentifier
        {
            get{ return this.m_formatIdentifier; }
        }

        /// <summary>
        /// A linear scan with OrdinalIgnoreCase, so "title" finds "Title". The first match wins,
        /// and KeyNotFoundException naming the property is thrown when nothing matches.
        /// </summary>
        public Property this[string name]
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumerateProperties();
                }
                foreach (Property property in this.m_properties.Values)
                {
                    if (property.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                    {
                        return property;
                    }
                }

                throw new KeyNotFoundException(String.Format(CultureInfo.InvariantCulture, "Property '{0}' not found", new Object[] { name }));
            }
        }

        public Property this[int id]
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumerateProperties();
                }
                Property property;
                // The dictionary's own KeyNotFoundException is rethrown with the id in the message
                // and kept as the inner exception.
                try
                {
                    property = this.m_properties[id];
                }
                catch (KeyNotFoundException exception)
                {
                    throw new KeyNotFoundException(String.Format(CultureInfo.InvariantCulture, "Property with Id '{0}' not found", new Object[] { id }), exception);
                }
                return property;
            }
        }

        public string Name
        {
            get{ return this.m_name; }
        }

        public PropertySets Parent
        {
            get{ return this.m_parent; }
        }

        public bool IsUnicode
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumerateProperties();
                }
                return this.m_unicode;
            }
        }

        /// <summary>
        /// Writes through Add_ and then re-enumerates unconditionally, even if already enumerated,
        /// so the returned Property reflects the fresh enumeration. If the id is still absent
        /// afterwards, the dictionary lookup throws KeyNotFoundException.
        /// </summary>
        public Property Add(int id, object value)
        {
            this.Add_(id, value);
            this.EnumerateProperties();
            return this.m_properties[id];
        }

        /// <summary>
        /// After the write, the id is found by scanning every cached value. The loop does not stop
        /// at a match, so with two names equal ignoring case the last one seen wins. If none
        /// matches, propId stays -1 and the final lookup throws KeyNotFoundException.
        /// </summary>
        public Property Add(string name, object value)
        {
            this.Add_(name, value);
            this.EnumerateProperties();

            Property prop;
            int propId = -1;
            foreach(var it in this.m_properties.Values)
            {
                prop = it;
                if (prop.Name.Equals(name,StringComparison.OrdinalIgnoreCase))
                {
                    propId = prop.Id;
                }
            }

            return this.m_properties[propId];
        }

        /// <summary>
        /// Unlike Add, this only clears the cache, so several writes can be made and the next
        /// reader pays for a single enumeration.
        /// </summary>
        public void Add1(int id, object value)
        {
            this.Add_(id, value);
            this.m_enumerated = false;
        }

        public void Add1(string name, object value)
        {
            this.Add_(name, value);
            this.m_enumerated = false;
        }

        /// <summary>
        /// Lazily enumerates, then answers with a dictionary key check.
        /// </summary>
        public bool Contains(int id)
        {
            if (!this.m_enumerated)
            {
                this.EnumerateProperties();
            }
            return this.m_properties.ContainsKey(id);
        }

        /// <summary>
        /// Uses the same case-insensitive scan as the string indexer but returns false instead of
        /// throwing.
        /// </summary>
        public bool Contains(string name)
        {
            if (!this.m_enumerated)
            {
                this.EnumerateProperties();
            }
            foreach (Property property in this.m_properties.Values)
            {
                if (property.Name.Equals(name, StringComparison.OrdinalIgnoreCase))
                {
                    return true;
                }
            }
            return false;
        }

        /// <summary>
        /// Only the flag is cleared; unlike ReleaseProperties, the cached Property objects are not
        /// disposed here.
        /// </summary>
        public void Refresh()
        {
            this.m_enumerated = false;
        }

        /// <summary>
        /// Null, empty or whitespace names return -1 before the resolver is consulted.
        /// </summary>
        public int GetPropertyId(string name)
        {
            if (string.IsNullOrWhiteSpace(name))
            {
                return -1;
            }
            // A resolver set on the parent collection takes precedence: it receives the name and
            // this set's format identifier, and its answer is used whenever it fills Id. If it
            // leaves Id null, the built-in tables below are tried.
            NameResolverDelegate nameResolver = m_parent.NameResolver;
            if (nameResolver != null)
            {
                PropertyInfo info = new PropertyInfo();
                info.Name = name;
                info.PropertySetId = this.m_formatIdentifier;
                nameResolver(ref info);
                if (info.Id != null)
                {
                    return info.Id.Value;
                }
            }
            // Built-in tables compare with OrdinalIgnoreCase. For example, in SummaryInformation
            // "author" returns SummaryInfoIds.Author, which is 4, and GetPropertyName(4) gives
            // back "Author".
            if (this.m_formatIdentifier == PropertySetIds.SummaryInformation)
            {
                if (name.Equals("Title", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Title;
                }
                if (name.Equals("Subject", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Subject;
                }
                if (name.Equals("Author", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Author;
                }
                if (name.Equals("Keywords", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Keywords;
                }
                if (name.Equals("Comments", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Comments;
                }
                if (name.Equals("Template", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Template;
                }
                // The display names do not follow the field names: "Last Saved By" maps to
                // LastAuthor (8), while "Last saved" maps to LastSaved (13).
                if (name.Equals("Last Saved By", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.LastAuthor;
                }
                if (name.Equals("Revision Number", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.RevNumber;
                }
                if (name.Equals("Total Editing Time", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.EditTime;
                }
                if (name.Equals("Last Printed", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.LastPrinted;
                }
                if (name.Equals("Created", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Created;
                }
                if (name.Equals("Last saved", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.LastSaved;
                }
                if (name.Equals("Number of Pages", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.PageCount;
                }
                if (name.Equals("Number of Words", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.WordCount;
                }
                if (name.Equals("Number of Characters", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.CharCount;
                }
                if (name.Equals("Thumbnail", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Thumbnail;
                }
                if (name.Equals("Name of Creating Application", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.AppName;
                }
                if (name.Equals("Security", StringComparison.OrdinalIgnoreCase))
                {
                    return SummaryInfoIds.Security;
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.DocumentSummaryInformation)
            {
                if (name.Equals("Category", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.Category;
                }
                if (name.Equals("PresentationTarget", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.PresFormat;
                }
                if (name.Equals("Bytes", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.ByteCount;
                }
                if (name.Equals("Lines", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.LineCount;
                }
                if (name.Equals("Paragraphs", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.ParCount;
                }
                if (name.Equals("Slides", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.SlideCount;
                }
                if (name.Equals("Notes", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.NoteCount;
                }
                if (name.Equals("HiddenSlides", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.HiddenCount;
                }
                if (name.Equals("MMClips", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.MMClipCount;
                }
                if (name.Equals("ScaleCrop", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.Scale;
                }
                if (name.Equals("HeadingPairs", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.HeadingPair;
                }
                if (name.Equals("TitlesofParts", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.DocParts;
                }
                if (name.Equals("Manager", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.Manager;
                }
                if (name.Equals("Company", StringComparison.OrdinalIgnoreCase))
                {
                    return DocumentSummaryInfoIds.Company;
                }
                if (name.Equals("LinksUpToDate", StringComparison.OrdinalIgnoreCase))
                {
                    // "LinksUpToDate" maps to the LinksDirty id, 16.
                    return DocumentSummaryInfoIds.LinksDirty;
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.ExtendedSummaryInformation)
            {
                if (name.Equals("Name of Saving Application", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.NameOfSavingApplication;
                }
                if (name.Equals("DocumentID", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.DocumentID;
                }
                if (name.Equals("Status", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.Status;
                }
                if (name.Equals("Username", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.Username;
                }
                if (name.Equals("CreationLocale", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.CreationLocale;
                }
                if (name.Equals("Hardware", StringComparison.OrdinalIgnoreCase))
                {
                    return ExtendedSummaryInfoIds.Hardware;
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.MechanicalModeling)
            {
                if (name.Equals("Material", StringComparison.OrdinalIgnoreCase))
                {
                    return MechanicalModelingIds.Material;
                }
            }
            else
            {
                // ProjectInformation is tested inside the final else rather than as another
                // else-if. Any other format identifier falls through to -1.
                if (this.m_formatIdentifier == PropertySetIds.ProjectInformation)
                {
                    if (name.Equals("Document Number", StringComparison.OrdinalIgnoreCase))
                    {
                        return ProjectInfoIds.DocumentNumber;
                    }
                    if (name.Equals("Revision", StringComparison.OrdinalIgnoreCase))
                    {
                        return ProjectInfoIds.Revision;
                    }
                    if (name.Equals("Project Name", StringComparison.OrdinalIgnoreCase))
                    {
                        return ProjectInfoIds.ProjectName;
                    }
                }
            }
            // Unknown names, and sets whose format identifier matches none of the tables, yield
            // -1.
            return -1;
        }

        /// <summary>
        /// Mirrors GetPropertyId: the resolver is asked first, keyed by id, and its answer is used
        /// only if it sets a non-null Name. The built-in tables follow, and an empty string, not
        /// null, is returned when nothing matches.
        /// </summary>
        public string GetPropertyName(int id)
        {
            NameResolverDelegate nameResolver = m_parent.NameResolver;
            if (nameResolver != null)
            {
                PropertyInfo info = new PropertyInfo();
                info.Id = id;
                info.PropertySetId = this.m_formatIdentifier;
                nameResolver(ref info);
                if (info.Name != null)
                {
                    return info.Name;
                }
            }
            if (this.m_formatIdentifier == PropertySetIds.SummaryInformation)
            {
                // The case labels are literals equal to the SummaryInfoIds values 2 to 19, so
                // changing an id there needs the matching case changed too.
                switch (id)
                {
                    case 2:
                        return "Title";

                    case 3:
                        return "Subject";

                    case 4:
                        return "Author";

                    case 5:
                        return "Keywords";

                    case 6:
                        return "Comments";

                    case 7:
                        return "Template";

                    case 8:
                        return "Last Saved By";

                    case 9:
                        return "Revision Number";

                    case 10:
                        return "Total Editing Time";

                    case 11:
                        return "Last Printed";

                    case 12:
                        return "Created";

                    case 13:
                        return "Last saved";

                    case 14:
                        return "Number of Pages";

                    case 15:
                        return "Number of Words";

                    case 16:
                        return "Number of Characters";

                    case 17:
                        return "Thumbnail";

                    case 18:
                        return "Name of Creating Application";

                    case 19:
                        return "Security";
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.DocumentSummaryInformation)
            {
                switch (id)
                {
                    case 2:
                        return "Category";

                    case 3:
                        return "PresentationTarget";

                    case 4:
                        return "Bytes";

                    case 5:
                        return "Lines";

                    case 6:
                        return "Paragraphs";

                    case 7:
                        return "Slides";

                    case 8:
                        return "Notes";

                    case 9:
                        return "HiddenSlides";

                    case 10:
                        return "MMClips";

                    case 11:
                        return "ScaleCrop";

                    case 12:
                        return "HeadingPairs";

                    case 13:
                        return "TitlesofParts";

                    case 14:
                        return "Manager";

                    case 15:
                        return "Company";

                    case 16:
                        return "LinksUpToDate";
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.ExtendedSummaryInformation)
            {
                // Ids 3 to 5 and 10 to 13 have no name in this set and fall through to the empty
                // string.
                switch (id)
                {
                    case 2:
                        return "Name of Saving Application";

                    case 6:
                        return "DocumentID";

                    case 7:
                        return "Status";

                    case 8:
                        return "Username";

                    case 9:
                        return "CreationLocale";

                    case 14:
                        return "Hardware";
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.MechanicalModeling)
            {
                // Only id 3, the value of MechanicalModelingIds.Material, is named for this set.
                if (id == MechanicalModelingIds.Material)
                {
                    return "Material";
                }
            }
            else if (this.m_formatIdentifier == PropertySetIds.ProjectInformation)
            {
                switch (id)
                {
                    case 2:
                        return "Document Number";

                    case 3:
                        return "Revision";

                    case 4:
                        return "Project Name";
                }
            }
            return string.Empty;
        }

        /// <summary>
        /// Enumerates the cached values after loading them lazily; the order is the dictionary's,
        /// not sorted by id.
        /// </summary>
        public IEnumerator<Property> GetEnumerator()
        {
            if (!this.m_enumerated)
            {
                this.EnumerateProperties();
            }
            return this.m_properties.Values.GetEnumerator();
        }

        /// <summary>
        /// Acts only after an enumeration: it disposes each cached Property, empties the dictionary
        /// and clears the flag, so a later read enumerates again.
        /// </summary>
        private void ReleaseProperties()
        {
            if (this.m_enumerated)
            {
                foreach (IDisposable disposable in this.m_properties.Values)
                {
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                this.m_properties.Clear();
                this.m_enumerated = false;
            }
        }

        /// <summary>
        /// When disposing is false, nothing is released.
        /// </summary>
        protected void Dispose(bool disposing)
        {
            if (disposing)
            {
                ReleaseProperties();
            }

        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

    }
}
