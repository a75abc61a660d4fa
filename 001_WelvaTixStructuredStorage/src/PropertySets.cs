/*
 * Represents the property sets of one storage, cached by name in a case-insensitive dictionary
 * that EnumeratePropertySets fills on first use under m_enumerated. Version strings are loaded
 * separately through GetVersionInfo under m_gotVersionInfo. An instance can be a family master
 * holding member collections by name, or a member pointing back at its master, and the family
 * accessors throw InvalidOperationException when the role does not match. Status reads and writes
 * the extended-summary status and username. Disposal releases member collections, then cached
 * sets, then the storage.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.Collections.ObjectModel;
using System.Globalization;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using System.Security.Principal;
using System.Runtime.ExceptionServices;
using OpenMcdf;

namespace WelvaTix.StructuredStorage
{
    public sealed partial class PropertySets : IEnumerable, IEnumerable<PropertySet>, IDisposable
    {
        bool m_readOnly;
        /// <summary>
        /// Role flags: a master exposes FamilyMembers and GetFamilyMember, and a member exposes
        /// FamilyMaster and FamilyName. Each accessor checks its flag before reading the field.
        /// </summary>
        bool m_isFamilyMaster;
        bool m_isFamilyMember;
        bool m_enumerated;
        bool m_gotVersionInfo;

        string m_path;
        string m_createdVersion;
        string m_lastSavedVersion;
        string m_familyName;

        PropertySets m_familyMaster;
        NameResolverDelegate m_nameResolver;

        /// <summary>
        /// Keyed by set name with OrdinalIgnoreCase, so the string indexer and Contains(string)
        /// ignore case; the Guid overloads scan the values instead.
        /// </summary>
        Dictionary<string, PropertySet> m_propertySets = new Dictionary<string, PropertySet>(StringComparer.OrdinalIgnoreCase);
        Dictionary<string, PropertySets> m_familyMembers;

        /// <summary>
        /// The storage holding the sets and the file it lies in. ReleaseStorage must release them
        /// even on the finalizer path.
        /// </summary>
        Storage m_storage;
        RootStorage m_masterStorage;

        IPropertySetStorage m_propSetStorage;

        /// <summary>
        /// Private, so instances come only from members of this class. The version strings start
        /// empty rather than null.
        /// </summary>
        PropertySets()
        {
            this.m_enumerated = false;
            this.m_gotVersionInfo = false;
            this.m_createdVersion = string.Empty;
            this.m_lastSavedVersion = string.Empty;
        }

        #region IEnumerable Members

        IEnumerator IEnumerable.GetEnumerator()
        {
            if (!m_enumerated)
            {
                EnumeratePropertySets();
            }

            return m_propertySets.Values.GetEnumerator();
        }

        #endregion

        public int Count
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumeratePropertySets();
                }
                return this.m_propertySets.Count;
            }
        }


        public string CreatedVersion
        {
            get
            {
                if (!this.m_gotVersionInfo)
                {
                    this.GetVersionInfo();
                }
                return this.m_createdVersion;
            }
        }

        public string LastSavedVersion
        {
            get
            {
                if (!this.m_gotVersionInfo)
                {
                    this.GetVersionInfo();
                }
                return this.m_lastSavedVersion;
            }
        }

        public PropertySets FamilyMaster
        {
            get
            {
                if (!this.m_isFamilyMember)
                {
                    throw new InvalidOperationException("Property Sets do not belong to an FOA member");
                }
                return this.m_familyMaster;
            }
        }

        public ReadOnlyCollection<PropertySets> FamilyMembers
        {
            get
            {
                if (!this.m_isFamilyMaster)
                {
                    throw new InvalidOperationException("Property Sets do not belong to an FOA Document");
                }
                // Returns a read-only wrapper over a new list, so later changes to m_familyMembers
                // do not show in it.
                return new List<PropertySets>(this.m_familyMembers.Values).AsReadOnly();
            }
        }

        public string FamilyName
        {
            get
            {
                if (!this.m_isFamilyMember)
                {
                    throw new InvalidOperationException("Property Sets do not belong to an FOA member");
                }
                return this.m_familyName;
            }
        }

        public bool IsFamilyMaster
        {
            get{ return this.m_isFamilyMaster; }
        }

        public bool IsFamilyMember
        {
            get{ return this.m_isFamilyMember; }
        }

        public bool IsReadOnly
        {
            get{ return this.m_readOnly; }
        }

        /// <summary>
        /// A linear scan over the cached sets that returns the first set whose format identifier
        /// matches.
        /// </summary>
        public PropertySet this[Guid formatIdentifier]
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumeratePropertySets();
                }
                
                foreach (var it in m_propertySets.Values)
                {
                    if (it.FormatIdentifier == formatIdentifier)
                        return it;
                }
                

                throw new KeyNotFoundException(String.Format(CultureInfo.InvariantCulture, "Property Set with ID '{0}' not found", new Object[] { formatIdentifier }));
            }
        }

        public PropertySet this[string name]
        {
            get
            {
                if (!this.m_enumerated)
                {
                    this.EnumeratePropertySets();
                }

                PropertySet g;
                // The dictionary's exception is rethrown with the set name in the message, and the
                // original is kept as the inner exception.
                try
                {
                    g = this.m_propertySets[name];
                }
                catch (KeyNotFoundException exception)
                {
                    throw new KeyNotFoundException(String.Format(CultureInfo.InvariantCulture, "Property Set '{0}' not found", new Object[] { name }), exception);
                }
                return g; 

            }
        }

        /// <summary>
        /// Reads id 7 of the extended-summary set (ExtendedSummaryInfoIds.Status). The stored value
        /// is turned into text and parsed ignoring case, so int 7, "7" and "draft" all yield Draft.
        /// A missing set, missing property, null value or failed parse gives Unknown.
        /// </summary>
        public DocumentStatus Status
        {
            get{
                // Check if it have Extended Summary Information
                if (!this.Contains(PropertySetIds.ExtendedSummaryInformation))
                {
                    return DocumentStatus.Unknown;
                }

                PropertySet item = this[PropertySetIds.ExtendedSummaryInformation];

                // Check if it has Status
                if (item.Contains(7))
                {
                    object itemValue = item[7].Value;
                    if (itemValue == null)
                    {
                        return DocumentStatus.Unknown;
                    }
                    try
                    {
                        DocumentStatus status = DocumentStatus.Unknown;

                        // TryParse sets status to 0 on failure, overwriting the Unknown default.
                        // An unparsable value is therefore mapped back to Unknown here.
                        if (!Enum.TryParse(itemValue.ToString(), true, out status))
                        {
                            return DocumentStatus.Unknown;
                        }

                        return status;
                    }
                    catch (Exception)
                    {
                        return DocumentStatus.Unknown;
                    }
                }
                return DocumentStatus.Unknown;
            }

            // Creates the extended-summary set if it is absent, stores the status as its int
            // (Draft becomes 7) under id 7, then records the current Windows account name under id
            // 8 (Username). Each missing property is written with Add, which re-enumerates the
            // set.
            set{
                PropertySet item;
                if (this.Contains(PropertySetIds.ExtendedSummaryInformation))
                {
                    item = this[PropertySetIds.ExtendedSummaryInformation];
                }
                else
                {
                    item = this.Add(PropertySetIds.ExtendedSummaryInformation, false);
                }
                if (item.Contains(7))
                {
                    item[7].Value = (int)value;
                }
                else
                {
                    item.Add(7, (int)value);
                }
                string userName = WindowsIdentity.GetCurrent().Name;
                userName = userName.Substring(userName.LastIndexOf('\\') + 1);
                if (item.Contains(8))
                {
                    item[8].Value = userName;
                }
                else
                {
                    item.Add(8, userName);
                }
            }
        }

        /// <summary>
        /// Each PropertySet of this collection reads this through Parent on every name or id
        /// lookup, so a change affects later lookups without a refresh.
        /// </summary>
        public NameResolverDelegate NameResolver
        {
            get { return this.m_nameResolver; }
            set { this.m_nameResolver = value; }
        }

        public bool Contains(Guid formatIdentifier)
        {
            if (!this.m_enumerated)
            {
                this.EnumeratePropertySets();
            }
            foreach (PropertySet propertySet in this.m_propertySets.Values)
            {
                if (propertySet.FormatIdentifier == formatIdentifier)
                {
                    return true;
                }
            }
            return false;
        }

        public bool Contains(string name)
        {
            if (!this.m_enumerated)
            {
                this.EnumeratePropertySets();
            }
            return this.m_propertySets.ContainsKey(name);
        }

        /// <summary>
        /// Throws InvalidOperationException when this collection is not a master, and the
        /// dictionary throws KeyNotFoundException for an unknown name.
        /// </summary>
        public PropertySets GetFamilyMember(string name)
        {
            if (!this.m_isFamilyMaster)
            {
                throw new InvalidOperationException("Property Sets do not belong to an FOA Document");
            }
            return this.m_familyMembers[name];
        }

        /// <summary>
        /// Shorthand for the two-argument Add with false.
        /// </summary>
        public PropertySet Add(Guid formatIdentifier)
        {
            return this.Add(formatIdentifier, false);
        }

        /// <summary>
        /// Clears the load flags of this collection and, for a master, of every member, so sets and
        /// version strings are fetched again on next access. Nothing is disposed here.
        /// </summary>
        public void Refresh()
        {
            if (this.m_isFamilyMaster)
            {
                foreach (var it in m_familyMembers.Values)
                {
                    it.Refresh();
                }
            }
            this.m_enumerated = false;
            this.m_gotVersionInfo = false;
        }


        #region IEnumerable<PropertySet> Members

        public IEnumerator<PropertySet> GetEnumerator()
        {
            if (!m_enumerated)
            {
                EnumeratePropertySets();
            }
            
            return m_propertySets.Values.GetEnumerator();
        }

        #endregion            

        /// <summary>
        /// Releases in a fixed order: family members first, then the cached sets (only if
        /// enumerated), then this collection's storage. ReleaseStorage runs even when nothing was
        /// enumerated.
        /// </summary>
        private void ReleasePropertySets()
        {
            if (this.m_isFamilyMaster)
            {
                foreach (var it in m_familyMembers.Values)
                {
                    if (it != null)
                    {
                        it.Dispose();
                    }
                }
            }
            if (this.m_enumerated)
            {
                foreach (IDisposable disposable in this.m_propertySets.Values)
                {
                    if (disposable != null)
                    {
                        disposable.Dispose();
                    }
                }
                this.m_propertySets.Clear();
                this.m_enumerated = false;
            }
            this.ReleaseStorage();
        }

        [HandleProcessCorruptedStateExceptions]
        protected void Dispose(bool disposing)
        {
            if (disposing)
            {
                ReleasePropertySets();
            }
            else
            {
                // On the finalizer path only ReleaseStorage runs; the cached sets and family
                // members are not touched.
                ReleaseStorage();
            }

        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

    }
}
