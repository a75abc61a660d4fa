using System;
using System.Diagnostics;

namespace WelvaTix.StructuredStorage
{
    /// <summary>
    /// Read-only view of one property: the accessors expose only stored fields, and Value has no
    /// setter here.
    /// </summary>
    public sealed class Property : IDisposable
    {
        int m_id;
        string m_name;
        object m_value;

        PropertySet m_parent;
        PropertyType m_type;

        public object Value
        {
            get
            {
                return this.m_value;
            }
        }

        public string Name
        {
            get
            {
                // Only debug builds check this. In release builds a null name is returned as is,
                // and the case-insensitive lookups in PropertySet would then throw on it.
                Debug.Assert(this.m_name != null, "Property name is null");
                return this.m_name;
            }
        }

        public PropertySet Parent
        {
            get
            {
                return this.m_parent;
            }
        }

        public PropertyType Type
        {
            get
            {
                return this.m_type;
            }
        }

        public int Id
        {
            get
            {
                return this.m_id;
            }
        }

        protected void Dispose(bool disposing)
        {
        }

        public void Dispose()
        {
            Dispose(true);
            GC.SuppressFinalize(this);
        }

    }
}
